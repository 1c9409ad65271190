// Stand-in for the sign-in service of 005_MileriaIndustrialCloud: the HTTPS server (see Program.cs).
// Endpoints, under any tenant segment: GET /<tenant>/oauth2/v2.0/authorize (approves at once; its
// page posts a code to the program's loopback address) and POST /<tenant>/oauth2/v2.0/token
// (authorization code with PKCE, or refresh token).
using System;
using System.Collections.Concurrent;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Security.Cryptography;
using System.Text;
using System.Text.Json.Nodes;
using System.Text.RegularExpressions;
using System.Web;

namespace SignIn
{
    public sealed class SignInUser
    {
        public SignInUser(string userName, string objectId, string givenName, string surname)
        {
            UserName = userName;
            ObjectId = objectId;
            GivenName = givenName;
            Surname = surname;
        }

        public string UserName { get; }

        public string ObjectId { get; }

        public string GivenName { get; }

        public string Surname { get; }
    }

    public sealed class SignInServer : IDisposable
    {
        private readonly HttpListener listener = new HttpListener();
        private readonly int port;
        private readonly SignInUser user;
        private readonly ConcurrentDictionary<string, CodeGrant> codes = new ConcurrentDictionary<string, CodeGrant>();
        private readonly ConcurrentDictionary<string, string> refreshTokens = new ConcurrentDictionary<string, string>();

        public SignInServer(int port, SignInUser user)
        {
            this.port = port;
            this.user = user;
            BaseAddress = "https://localhost:" + port;
            listener.Prefixes.Add(BaseAddress + "/");
        }

        public string BaseAddress { get; }

        /// <summary>
        /// Seconds an access token stays valid.
        /// </summary>
        public int TokenLifetime { get; set; } = 3600;

        /// <summary>
        /// How many tokens were handed out.
        /// </summary>
        public int IssuedTokens { get; private set; }

        public void Start()
        {
            EnsureCertificate();
            listener.Start();
            listener.BeginGetContext(OnContext, null);
        }

        public void Dispose()
        {
            listener.Close();
        }

        /// <summary>
        /// Mono's HttpListener takes the certificate of a port from ~/.config/.mono/httplistener;
        /// it is made once with openssl for "localhost" and added to the user's trusted roots of Mono.
        /// </summary>
        private void EnsureCertificate()
        {
            var folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), ".mono", "httplistener");
            var certificate = Path.Combine(folder, port + ".cer");
            var pem = Path.Combine(folder, port + ".pem");
            var pvk = Path.Combine(folder, port + ".pvk");
            while (!File.Exists(certificate) || !MonoCanServe(pvk))
            {
                Directory.CreateDirectory(folder);
                var key = Path.Combine(folder, port + ".key");
                Run("openssl", $"req -x509 -newkey rsa:2048 -nodes -days 3650 -subj /CN=localhost -addext subjectAltName=DNS:localhost -keyout \"{key}\" -out \"{pem}\"");
                Run("openssl", $"rsa -in \"{key}\" -outform PVK -pvk-none -out \"{pvk}\"");
                Run("openssl", $"x509 -in \"{pem}\" -outform DER -out \"{certificate}\"");
            }

            // Mono's TLS client looks its trusted roots up by subject hash in new-certs/Trust; the
            // certificate is added again when that folder lost it.
            var trust = Directory.CreateDirectory(Path.Combine(folder, "..", "new-certs", "Trust")).FullName;
            var hash = Run("openssl", $"x509 -hash -noout -in \"{pem}\"").Trim();
            var text = File.ReadAllText(pem);
            var index = 0;
            for (; File.Exists(Path.Combine(trust, hash + "." + index)); index++)
            {
                if (File.ReadAllText(Path.Combine(trust, hash + "." + index)).Contains(text.Trim()))
                {
                    return;
                }
            }

            File.Copy(pem, Path.Combine(trust, hash + "." + index));
        }

        /// <summary>
        /// Mono's TLS server fails every handshake with a key one of whose private values (D, DP, DQ,
        /// InverseQ), at the full length of its field, starts with a zero byte followed by one below
        /// 0x80: about one key in ten. Such a key is made again. The PVK file holds the values
        /// little-endian after 44 header bytes: modulus, P, Q, DP, DQ, InverseQ, D.
        /// </summary>
        private static bool MonoCanServe(string pvk)
        {
            var blob = File.ReadAllBytes(pvk);
            var size = BitConverter.ToInt32(blob, 36) / 8;
            var half = size / 2;
            return new[] { 44 + 2 * size + half, 44 + 3 * size, 44 + 3 * size + half, 44 + 4 * size + half }
                .All(end => blob[end - 1] != 0 || blob[end - 2] >= 0x80);
        }

        private static string Run(string program, string arguments)
        {
            using (var process = Process.Start(new ProcessStartInfo(program, arguments) { UseShellExecute = false, RedirectStandardOutput = true, RedirectStandardError = true }))
            {
                var output = process.StandardOutput.ReadToEnd();
                process.StandardError.ReadToEnd();
                process.WaitForExit();
                return process.ExitCode == 0 ? output : throw new InvalidOperationException(program + " " + arguments + " failed");
            }
        }

        private void OnContext(IAsyncResult result)
        {
            HttpListenerContext context;
            try
            {
                context = listener.EndGetContext(result);
                listener.BeginGetContext(OnContext, null);
            }
            catch (Exception)
            {
                return;
            }

            try
            {
                Handle(context.Request, context.Response);
            }
            catch (Exception ex)
            {
                Reply(context.Response, 500, new JsonObject { ["error"] = "server_error", ["error_description"] = ex.Message });
            }
        }

        private void Handle(HttpListenerRequest request, HttpListenerResponse response)
        {
            var match = Regex.Match(request.Url.AbsolutePath, @"^/([^/]+)/oauth2/v2\.0/(authorize|token)$");
            if (!match.Success)
            {
                Reply(response, 404, null);
            }
            else if (match.Groups[2].Value == "authorize")
            {
                // The user approves at once: the page sends the code back to the program (form_post).
                var query = request.QueryString;
                var code = Guid.NewGuid().ToString("N");
                codes[code] = new CodeGrant(query["redirect_uri"], query["code_challenge"], query["scope"]);
                var page = "<html><body onload=\"document.forms[0].submit()\"><form method=\"post\" action=\"" + HttpUtility.HtmlAttributeEncode(query["redirect_uri"]) + "\">"
                    + "<input type=\"hidden\" name=\"code\" value=\"" + code + "\"/>"
                    + "<input type=\"hidden\" name=\"state\" value=\"" + HttpUtility.HtmlAttributeEncode(query["state"] ?? string.Empty) + "\"/>"
                    + "</form></body></html>";
                var bytes = Encoding.UTF8.GetBytes(page);
                response.ContentType = "text/html; charset=utf-8";
                response.OutputStream.Write(bytes, 0, bytes.Length);
                response.Close();
            }
            else
            {
                string body;
                using (var reader = new StreamReader(request.InputStream, Encoding.UTF8))
                {
                    body = reader.ReadToEnd();
                }

                var form = HttpUtility.ParseQueryString(body);
                var tokens = Issue(match.Groups[1].Value, form);
                Reply(response, tokens == null ? 400 : 200, tokens ?? new JsonObject { ["error"] = "invalid_grant" });
            }
        }

        /// <summary>
        /// Tokens for an authorization code (with its PKCE verifier) or a refresh token; null for
        /// anything else.
        /// </summary>
        private JsonObject Issue(string tenant, System.Collections.Specialized.NameValueCollection form)
        {
            string scope;
            if (form["grant_type"] == "authorization_code" && codes.TryRemove(form["code"] ?? string.Empty, out var grant)
                && grant.CodeChallenge == Base64Url(SHA256.Create().ComputeHash(Encoding.ASCII.GetBytes(form["code_verifier"] ?? string.Empty))))
            {
                scope = grant.Scope;
            }
            else if (form["grant_type"] == "refresh_token" && refreshTokens.TryRemove(form["refresh_token"] ?? string.Empty, out var refreshScope))
            {
                scope = refreshScope;
            }
            else
            {
                return null;
            }

            var now = DateTimeOffset.UtcNow.ToUnixTimeSeconds();
            var claims = new JsonObject
            {
                ["iss"] = BaseAddress + "/" + tenant + "/v2.0", ["aud"] = form["client_id"], ["tid"] = tenant, ["oid"] = user.ObjectId, ["sub"] = user.ObjectId,
                ["preferred_username"] = user.UserName, ["name"] = (user.GivenName + " " + user.Surname).Trim(), ["given_name"] = user.GivenName,
                ["family_name"] = user.Surname, ["iat"] = now, ["nbf"] = now, ["exp"] = now + TokenLifetime, ["ver"] = "2.0",
            };
            var refreshToken = Guid.NewGuid().ToString("N");
            refreshTokens[refreshToken] = scope;
            IssuedTokens++;
            return new JsonObject
            {
                ["token_type"] = "Bearer",
                ["scope"] = scope,
                ["expires_in"] = TokenLifetime,
                ["ext_expires_in"] = TokenLifetime,
                ["access_token"] = Jwt(claims),
                ["id_token"] = Jwt(claims),
                ["refresh_token"] = refreshToken,
                ["client_info"] = Base64Url(Encoding.UTF8.GetBytes(new JsonObject { ["uid"] = user.ObjectId, ["utid"] = tenant }.ToJsonString())),
            };
        }

        /// <summary>
        /// An unsigned token: a stand-in needs no signature, the cloud stand-in reads the claims.
        /// </summary>
        private static string Jwt(JsonObject claims)
        {
            return Base64Url(Encoding.UTF8.GetBytes("{\"alg\":\"none\",\"typ\":\"JWT\"}")) + "." + Base64Url(Encoding.UTF8.GetBytes(claims.ToJsonString())) + ".";
        }

        private static string Base64Url(byte[] bytes)
        {
            return Convert.ToBase64String(bytes).TrimEnd('=').Replace('+', '-').Replace('/', '_');
        }

        private static void Reply(HttpListenerResponse response, int status, JsonObject body)
        {
            try
            {
                response.StatusCode = status;
                if (body != null)
                {
                    var bytes = Encoding.UTF8.GetBytes(body.ToJsonString());
                    response.ContentType = "application/json; charset=utf-8";
                    response.OutputStream.Write(bytes, 0, bytes.Length);
                }

                response.Close();
            }
            catch (Exception)
            {
                // The client went away.
            }
        }

        private sealed class CodeGrant
        {
            public CodeGrant(string redirectUri, string codeChallenge, string scope)
            {
                RedirectUri = redirectUri;
                CodeChallenge = codeChallenge;
                Scope = scope;
            }

            public string RedirectUri { get; }

            public string CodeChallenge { get; }

            public string Scope { get; }
        }
    }
}
