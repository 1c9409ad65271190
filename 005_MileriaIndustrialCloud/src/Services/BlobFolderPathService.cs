/*
 * Applies the path rules of BlobFilePathService to folder paths, which have no trailing file-name
 * segment, by hiding its static methods with new. The URI and display conversions therefore keep
 * every segment. ConvertDisplayPathToBlobPath inverts the display conversion: it resolves the
 * tenant by name and maps the second segment back to its stored form. Both conversions block on a
 * storage-service tenant lookup and throw a NotFound IndustrialCloudHttpResponseException when no
 * tenant data comes back.
 */
using Mileria.IndustrialCloud.Environments;
using Mileria.IndustrialCloud.Exceptions;
using Mileria.IndustrialCloud.Libraries;
using Mileria.IndustrialCloud.Models;
using Mileria.IndustrialCloud.Properties;
using System;
using System.Linq;
using System.Net;
using System.Text;

namespace Mileria.IndustrialCloud.Services
{
    public class BlobFolderPathService : BlobFilePathService
    {
        public BlobFolderPathService(string path) : base(path)
        {
        }

        /// <summary>
        /// A folder path has no file name, so the result is empty whatever the input.
        /// </summary>
        public static new string GetFileName(string blobPath)
        {
            using (new Logger())
            {
                return string.Empty;
            }
        }
        /// <summary>
        /// Unlike the file version, the whole path is the query value, unescaped, so "T/share/docs"
        /// gives "...?path=T/share/docs".
        /// </summary>
        public static new Uri GetStorageServiceUri(string blobPath)
        {
            using (new Logger())
            {
                return new Uri(CloudEnvironment.GetInstance().StorageServiceFeUri + "?path=" + blobPath);
            }
        }

        public static new string ConvertBlobPathToDisplayPath(string blobPath)
        {
            using (new Logger())
            {
                var stringBuilder = new StringBuilder();
                var splitedStrings = blobPath.Split('/');

                var tenantIdString = splitedStrings.Length == 0 ? blobPath : splitedStrings.First();

                TenantResponseData[] tenantDataArray = IndustrialCloudStorageService.GetTenantAsync(new Guid(tenantIdString), true).Result.Tenants;
                if (tenantDataArray != null)
                {
                    stringBuilder.Append(tenantDataArray.First().TenantName);
                        // Runs from the second segment to the end, so "T/share/docs" becomes the
                        // tenant name, the shared-folder resource text and "docs", joined by
                        // slashes. A one-segment path gives the tenant name alone.
                        for (int i = 1; i < splitedStrings.Length; i++)
                        {
                            string displayName = splitedStrings[i];
                            // Uses the same second-segment mapping and order as the file version:
                            // shared folder name first, then the user's UniqueId, then a project
                            // ID.
                            if (i == 1)
                            {
                                var authenticationResult = ApplicationEnvironment.GetInstance().Authentication;
                                var projects = tenantDataArray.First().Projects;

                                if (splitedStrings[i] == SpecialFolderName)
                                {
                                    displayName = Resources.TenantSharedFolder;
                                }
                                else if ((authenticationResult != null) && (splitedStrings[i] == authenticationResult.UniqueId))
                                {
                                    displayName = Resources.PersonalFolderName;
                                }
                                else if (projects != null)
                                {
                                    var project = projects.FirstOrDefault(e => e.ProjectId.ToString() == splitedStrings[i]);
                                    if (project != null)
                                    {
                                        displayName = project.ProjectName;
                                    }
                                }
                            }
                            stringBuilder.Append($"/{displayName}");
                        }
                }
                else
                {
                    throw new IndustrialCloudHttpResponseException(HttpStatusCode.NotFound, false);
                }

                return stringBuilder.ToString();
            }
        }

        /// <summary>
        /// Reverses ConvertBlobPathToDisplayPath, so "TenantName/&lt;shared-folder text&gt;/docs"
        /// becomes "&lt;tenant GUID&gt;/share/docs". The first segment is looked up as a tenant
        /// name, and the first match's TenantId starts the result.
        /// </summary>
        public static string ConvertDisplayPathToBlobPath(string displayPath)
        {
            using (new Logger())
            {
                var stringBuilder = new StringBuilder();
                var splitedStrings = displayPath.Split('/');

                string tenantName = splitedStrings.Length == 0 ? displayPath : splitedStrings.First();

                TenantResponseData[] tenantDataArray = IndustrialCloudStorageService.GetTenantAsync(tenantName, true).Result.Tenants;
                // Unlike the other conversions, an empty tenant array also counts as not found, so
                // First below always has an element.
                if ((tenantDataArray != null) && tenantDataArray.Length != 0)
                {
                    stringBuilder.Append(tenantDataArray.First().TenantId);
                    for (int i = 1; i < splitedStrings.Length; i++)
                    {
                        var blobFilePath = splitedStrings[i];
                        // The second segment is checked in this order: shared-folder resource
                        // text, then the personal folder name (only while signed in, otherwise it
                        // falls through), then a project name. A project named like either
                        // resource text is therefore never matched by its name.
                        if (i == 1)
                        {
                            var authenticationResult = ApplicationEnvironment.GetInstance().Authentication;
                            var projects = tenantDataArray.First().Projects;

                            if (splitedStrings[i] == Resources.TenantSharedFolder)
                            {
                                blobFilePath = SpecialFolderName;
                            }
                            else if ((authenticationResult != null) && (splitedStrings[i] == Resources.PersonalFolderName))
                            {
                                blobFilePath = authenticationResult.UniqueId;
                            }
                            else if (projects != null)
                            {
                                var project = projects.FirstOrDefault(e => e.ProjectName == splitedStrings[i]);
                                if (project != null)
                                {
                                    blobFilePath = project.ProjectId.ToString();
                                }
                            }
                        }
                        stringBuilder.Append($"/{blobFilePath}");
                    }
                }
                else
                {
                    throw new IndustrialCloudHttpResponseException(HttpStatusCode.NotFound, false);
                }

                return stringBuilder.ToString();
            }
        }
    }
}
