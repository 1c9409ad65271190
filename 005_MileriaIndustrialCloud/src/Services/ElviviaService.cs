/*
 * Abstract base for the per-type Elvivia handlers. Subclasses provide the registry key, label,
 * extensions, icon, filter and comparison, and the base turns them into public queries plus
 * OpenElvivia. GetInstance lazily creates one shared instance from ApplicationEnvironment's
 * ElviviaType through CreateElviviaInstance and keeps it for the rest of the process. Logger reads
 * its label on every write.
 */
using Mileria.IndustrialCloud.Entities;
using Mileria.IndustrialCloud.Environments;
using Mileria.IndustrialCloud.Services;
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Windows;

namespace Mileria.IndustrialCloud.Services
{
    internal abstract class ElviviaService
    {
        public static readonly int ElviviaMaxPath = 240;
        protected abstract string ElviviaKey { get; }
        protected abstract string ElviviaTypeString { get; }
        protected abstract string[] SupportFileTypes { get; }
        protected abstract bool SupportComparison { get; }
        protected abstract System.Drawing.Bitmap Icon { get; }
        private static ElviviaService? instance = null;
        private readonly ElviviaType type = ElviviaType.NotSpecified;

        public abstract string GetFilterSring();
        public abstract void Compare(string sourceFilePath, string destinationFilePath);

        protected ElviviaService(ElviviaType t)
        {
            type = t;
        }

        private ElviviaService() : this(ElviviaType.NotSpecified)
        {
        }

        /// <summary>
        /// The instance is cached after the first call, so a later change to
        /// ApplicationEnvironment's type is not picked up. When creation throws, nothing is cached
        /// and the next call tries again.
        /// </summary>
        public static ElviviaService GetInstance()
        {
            if (instance == null)
            {
                instance = CreateElviviaInstance(ApplicationEnvironment.GetInstance().ElviviaType);
            }
            return instance;
        }

        /// <summary>
        /// Only the three listed types have a handler; NotSpecified or any other value throws
        /// NotSupportedException.
        /// </summary>
        public static ElviviaService CreateElviviaInstance(ElviviaType type)
        {
            switch (type)
            {
                case ElviviaType.GTWorks3:
                    return new ElviviaGtWorks3Service(type);
                case ElviviaType.GXWorks2:
                    return new ElviviaGxWorks2Service(type);
                case ElviviaType.GXWorks3:
                    return new ElviviaGxWorks3Service(type);
                default:
                    throw new NotSupportedException();
            }
        }

        public string GetElviviaPath()
        {
            return RegistryEntity.GetElviviaPath(ElviviaKey);
        }

        public ElviviaType GetElviviaType()
        {
            return type;
        }

        public string GetElviviaTypeString()
        {
            return ElviviaTypeString;
        }

        public string[] GetSupportFileTypes()
        {
            return SupportFileTypes;
        }

        public System.Drawing.Bitmap GetIcon()
        {
            return Icon;
        }

        /// <summary>
        /// Lowercases both sides and expects the leading dot, so ".GX3" matches ".gx3" but "gx3"
        /// matches nothing.
        /// </summary>
        public bool CheckSupportExtension(string extenstion)
        {
            return SupportFileTypes.Where(e => e.ToLower() == extenstion.ToLower()).Any();
        }

        /// <summary>
        /// Path.GetExtension includes the dot and gives empty text for a path without one. The
        /// argument must therefore include the dot to match; case is ignored.
        /// </summary>
        public bool CheckOpenedProjectExtension(string extensition, string elviviaProjectPath)
        {
            var extension = Path.GetExtension(elviviaProjectPath);
            return extensition.ToLower() == extension.ToLower();
        }

        /// <summary>
        /// Launches the executable through the shell with the file path in quotes and returns at
        /// once. A failure is not rethrown: it is logged, recorded as ElviviaFailed in the
        /// operation result, and shown in a dialog.
        /// </summary>
        public void OpenElvivia(string filePath)
        {
            using (Logger logger = new Logger())
            {
                try
                {
                    var processStartInfo = new ProcessStartInfo()
                    {
                        FileName = GetElviviaPath(),
                        Arguments = "\"" + filePath + "\"",
                        UseShellExecute = true
                    };
                    var process = new Process() { StartInfo = processStartInfo };
                    process.Start();
                    return;
                }
                catch (Exception e)
                {
                    logger.WriteLog("ELVIVIA cannnot executed", Logger.LogType.Error);
                    logger.WriteLog(e.Message, Logger.LogType.Error);
                    ApplicationEnvironment.GetInstance().OperationResult.Result = IndustrialCloudResult.ElviviaFailed;
                    Dialog.CloudWindowService.Show(Properties.Resources.ElviviaFailed);
                }
            }
        }

        public bool CheckSupportComparison()
        {
            return SupportComparison;
        }
    }
}
