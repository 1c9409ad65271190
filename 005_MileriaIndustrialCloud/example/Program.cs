// Example: plays the host tool, which starts the cloud program once per operation with
// "locale toolType hostWindowHandle operation [arguments]", then reads the result text from the
// program's standard output (UTF-16) and the result code from its exit code.
// WPF pages do not run under Mono, so the example starts itself in the program's place
// ("--run" and the same arguments). That run takes the arguments through the program's start
// (App.Start), does through the program's services what the user would do on the operation's page
// (first tenant, the Shared folder, the first file; the overwrite question answered with yes), and
// hands the result back through OperationResult.WritePipe and its exit code.
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading.Tasks;
using Mileria.IndustrialCloud.Environments;
using Mileria.IndustrialCloud.Exceptions;
using Mileria.IndustrialCloud.Services;
using static Mileria.IndustrialCloud.Libraries.IndustrialCloudStorageService;

namespace Mileria.IndustrialCloud.Example
{
    public static class Program
    {
        private const string DateFormat = "yyyy-MM-ddTHH:mm:ss.fffffffZ";

        public static int Main(string[] args)
        {
            if (args.Length > 0 && args[0] == "--run")
            {
                return RunOperationAsync(args.Skip(1).ToArray()).GetAwaiter().GetResult();
            }

            // The host: sign in, save a project as a new cloud file, open a cloud file, save the
            // changed project, and open the first version of the file.
            var project = Path.Combine(Path.GetTempPath(), "line.gx3");
            File.WriteAllText(project, "line program, first state");
            var ok = RunAsHost("Login", out _);
            ok &= RunAsHost("SaveAs", out var savedAs, project);
            ok &= RunAsHost("Open", out _, Guid.NewGuid().ToString());
            File.WriteAllText(project, "line program, second state");
            var fields = savedAs.Split('|');
            ok &= fields.Length == 3 && RunAsHost("Save", out _, project, fields[1], fields[2]);
            ok &= fields.Length == 3 && RunAsHost("Version", out _, fields[1]);
            return ok ? 0 : 1;
        }

        private static bool RunAsHost(string operation, out string result, params string[] operationArgs)
        {
            var self = typeof(Program).Assembly.Location;
            var arguments = new[] { "--run", "en-us", "gxworks3", "1A2B", operation }.Concat(operationArgs).Select(a => "\"" + a + "\"");
            var onMono = Type.GetType("Mono.Runtime") != null;
            var start = new ProcessStartInfo(onMono ? "mono" : self, (onMono ? "\"" + self + "\" " : string.Empty) + string.Join(" ", arguments))
            {
                UseShellExecute = false,
                RedirectStandardOutput = true,
                StandardOutputEncoding = Encoding.Unicode,
                RedirectStandardError = true,
            };
            using (var process = Process.Start(start))
            {
                var error = process.StandardError.ReadToEndAsync();
                result = process.StandardOutput.ReadToEnd();
                process.WaitForExit();

                // Linux keeps only the low byte of an exit code; the run also names its result on standard error.
                Console.WriteLine($"{operation,-7} exit code {process.ExitCode} ({error.Result.Trim()}): {result}");
                return process.ExitCode == 0;
            }
        }

        /// <summary>
        /// One run of the program for the host, with a scripted user in place of the page.
        /// </summary>
        private static async Task<int> RunOperationAsync(string[] args)
        {
            App.Start(args);
            var environment = ApplicationEnvironment.GetInstance();
            var result = environment.OperationResult;
            try
            {
                var user = await LoginService.Login();
                if (string.IsNullOrEmpty(user))
                {
                    result.Result = IndustrialCloudResult.Unauthorized;
                    return (int)result.Result;
                }

                var tenants = (await GetTenantsAsync()).Tenants;
                var tenantId = tenants.First(t => AuthorizateTenant(t.TenantId).Result).TenantId;
                var folder = tenantId + "/share";
                switch (environment.CurrentOperation)
                {
                    case Operation.Login:
                        result.OutArgument = user;
                        break;
                    case Operation.SaveAs:
                        var name = Path.GetFileName(SaveAsService.GetFilePath());
                        var existing = (await GetFoldersAsync(tenantId, folder)).Value.FirstOrDefault(f => f.DisplayName == name);
                        var blobPath = folder + "/" + name;
                        var saved = await UploadFileAsync(tenantId, blobPath, existing?.ModifiedDate ?? DateTime.UtcNow, SaveAsService.GetFilePath());
                        result.OutArgument = BlobFolderPathService.ConvertBlobPathToDisplayPath(blobPath) + "|" + blobPath + "|" + saved.ToString(DateFormat);
                        break;
                    case Operation.Open:
                        var file = (await GetFoldersAsync(tenantId, folder)).Value.First(f => ElviviaService.GetInstance().CheckSupportExtension(Path.GetExtension(f.DisplayName)));
                        var path = await DownloadFileAsync(tenantId, file.PhysicalPath, FilePathCollection.GetInstance().TempPath);
                        result.OutArgument = path + "|" + BlobFolderPathService.ConvertBlobPathToDisplayPath(file.PhysicalPath) + "|" + file.PhysicalPath + "|" + file.ModifiedDate.Value.ToString(DateFormat);
                        break;
                    case Operation.Save:
                        result.Result = await SaveService.Save(BlobFilePathService.GetTenantId(SaveService.GetBlobPath()), SaveService.GetBlobPath(), SaveService.GetModifiedDate(), SaveService.GetFilePath());
                        break;
                    case Operation.Version:
                        var versionPath = VersionService.GetFileBlobPath();
                        var oldest = (await GetVersionsAsync(tenantId, versionPath)).Value.Last();
                        var target = Path.Combine(FilePathCollection.GetInstance().TempPath, "version1_" + BlobFilePathService.GetFileName(versionPath));
                        result.OutArgument = "1|" + await DownloadVersionAsync(tenantId, versionPath, oldest.ModifiedDate, target);
                        break;
                }

                result.WritePipe();
            }
            catch (IndustrialCloudHttpResponseException ex)
            {
                result.Result = ex.GetResultCode();
            }

            Console.Error.WriteLine(result.Result);
            return (int)result.Result;
        }
    }
}
