// Stand-in for the cloud web API that 005_MileriaIndustrialCloud calls (platform service: tenants,
// user application; shared storage: folders, files, versions, specific version; signed blob links
// for download and upload). It listens on 127.0.0.1 and keeps everything in a folder:
//   <root>/tenants.json                 tenants, their users (user object ids) and projects
//   <root>/<tenantId>/<path>            the stored files ("share", "<userId>", "<projectId>" first)
//   <root>/.versions/<blob path>/<stamp> every uploaded version, with <stamp>.json naming its author
// Tokens are the sign-in stand-in's (stubs/SignIn): the "oid" claim names the user; an expired
// token is answered with 401.
// Usage: mono CloudApi.exe <port> <root folder> [deprecation date]
using System;
using System.IO;
using System.Threading;

namespace CloudApi
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            if (args.Length < 2)
            {
                Console.Error.WriteLine("usage: CloudApi.exe <port> <root folder> [deprecation date]");
                return 2;
            }

            using (var server = new CloudApiServer(int.Parse(args[0]), Path.GetFullPath(args[1]), args.Length > 2 ? args[2] : null))
            {
                server.Start();
                Console.WriteLine("cloud API stand-in on " + server.BaseAddress + " over " + Path.GetFullPath(args[1]));
                Thread.Sleep(Timeout.Infinite);
            }

            return 0;
        }
    }
}
