// Stand-in for the sign-in service (OAuth 2.0 identity provider) that 005_MileriaIndustrialCloud signs
// in with through MSAL. It approves every sign-in at once for one configured user and hands out
// unsigned tokens that the cloud API stand-in (stubs/CloudApi) reads. It listens on https://localhost
// (MSAL takes only https sign-in addresses) with a certificate it makes and trusts for Mono itself.
// Usage: mono SignIn.exe <port> <user name> <user object id> [given name] [surname]
using System;
using System.Threading;

namespace SignIn
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            if (args.Length < 3)
            {
                Console.Error.WriteLine("usage: SignIn.exe <port> <user name> <user object id> [given name] [surname]");
                return 2;
            }

            var user = new SignInUser(args[1], args[2], args.Length > 3 ? args[3] : string.Empty, args.Length > 4 ? args[4] : string.Empty);
            using (var server = new SignInServer(int.Parse(args[0]), user))
            {
                server.Start();
                Console.WriteLine("sign-in stand-in on " + server.BaseAddress + " for " + user.UserName);
                Thread.Sleep(Timeout.Infinite);
            }

            return 0;
        }
    }
}
