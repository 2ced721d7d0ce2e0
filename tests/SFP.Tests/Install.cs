using ApiServices;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace SFP.Tests
{
    /// <summary>
    /// SFP.exe installed as the tax program has it: BELRITEC19\SFP\SFP.exe beside CF\config.19 (the
    /// tax setup: firm account 12345, ERO password 54321, data path DATA) and REPORTS. The program
    /// runs under Mono against the portal stand-in (stubs/SfpPortal, SFP_API_URL or
    /// http://127.0.0.1:61372/api/) and s3rver (AWS_ENDPOINT_URL_S3 or http://127.0.0.1:4569), both
    /// started before the tests; the tests run under xvfb-run, and xdotool answers the dialogs.
    /// </summary>
    public class Install : IDisposable
    {
        public const string Passphrase = "A4509#8DD";
        public static readonly string ApiUrl = Environment.GetEnvironmentVariable("SFP_API_URL") ?? "http://127.0.0.1:61372/api/";
        public static readonly string S3Url = Environment.GetEnvironmentVariable("AWS_ENDPOINT_URL_S3") ?? "http://127.0.0.1:4569";

        public readonly string Root = Path.Combine(Path.GetTempPath(), "sfp-tests-" + Guid.NewGuid().ToString("N"), "BELRITEC19");
        public string Program => Path.Combine(Root, "SFP", "SFP.exe");
        public string Reports => Path.Combine(Root, "REPORTS");
        public string Data => Path.Combine(Root, "DATA");
        public string ConfigFile => Path.Combine(Root, "CF", "config.19");
        private readonly string userData;
        private readonly string bin = Path.GetDirectoryName(typeof(Globals).Assembly.Location);

        public Install()
        {
            userData = Path.Combine(Path.GetDirectoryName(Root), "xdg");
            // The saved sign-in tokens of the program and of the tests' own sign-in go here.
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", userData);
            Environment.SetEnvironmentVariable("AWS_ENDPOINT_URL_S3", S3Url);
            Directory.CreateDirectory(Path.Combine(Root, "SFP"));
            foreach (string file in Directory.GetFiles(bin).Where(f => f.EndsWith(".dll") || f.EndsWith("SFP.exe")))
                File.Copy(file, Path.Combine(Root, "SFP", Path.GetFileName(file)));
            Directory.CreateDirectory(Path.GetDirectoryName(ConfigFile));
            Directory.CreateDirectory(Reports);
            Directory.CreateDirectory(Data);
            WriteTaxSetup("12345");
        }

        public void Dispose() => Directory.Delete(Path.GetDirectoryName(Root), true);

        /// <summary>The fixed-width tax setup record read by ObroLin.TaxSetup.</summary>
        public void WriteTaxSetup(string account)
        {
            char[] record = new string(' ', 4412).ToCharArray();
            Data.CopyTo(0, record, 0, Data.Length);
            account.CopyTo(0, record, 1226, account.Length);
            record[3846] = '0';
            "54321".CopyTo(0, record, 4239, 5);
            File.WriteAllText(ConfigFile, new string(record));
        }

        /// <summary>Signs preparer1 in for this preparer, as the tax program does; the program finds the saved token.</summary>
        public static void SignIn(string preparer, string apiUrl = null)
        {
            ApiOperations.SetBaseApiCall(IntPtr.Zero, apiUrl ?? ApiUrl, "12345", "", preparer);
            Assert.True(ApiOperations.AuthenticateUser("preparer1", "Secret#1", out string code) != null, "sign-in failed (" + code + "); is the portal stand-in running?");
        }

        public string WriteFile(string name, byte[] content)
        {
            string path = Path.Combine(Data, name);
            File.WriteAllBytes(path, content);
            // The upload XML names files as the tax program does, with a backslash before the name.
            return Data + "\\" + name;
        }

        public string WriteXml(string name, string xml)
        {
            string path = Path.Combine(Data, name);
            File.WriteAllText(path, xml);
            return path;
        }

        public static string ClientXml(string first, string last, string email, string last4, string encryptedSSN, params string[] files) =>
            $"<Client first=\"{first}\" last=\"{last}\" email=\"{email}\" last4=\"{last4}\" encryptSSN=\"{encryptedSSN}\" linkSSN=\"\"><files>" +
            string.Concat(files.Select(f => $"<File path=\"{f}\" />")) + "</files></Client>";

        public static string Unique(string prefix) => prefix + Guid.NewGuid().ToString("N").Substring(0, 6);

        /// <summary>The encrypted form of an SSN that the tax program writes (reversed hex of the SSN plus 235).</summary>
        public static string EncryptSSN(int ssn) => new string((ssn + 235).ToString("x").Reverse().ToArray());

        /// <summary>An SSN no earlier run gave the long-running portal stand-in.</summary>
        public static int NewSSN() => random.Next(100000000, 899999999);
        private static readonly Random random = new Random();

        /// <summary>
        /// Runs SFP.exe with the settings pointed at the stand-ins, answering each dialog whose
        /// title is a key of answers with that key list (xdotool arguments), and returns the exit code.
        /// </summary>
        public int Run(Dictionary<string, string[]> answers, string apiUrl, params string[] args)
        {
            // The settings point the program at the stand-in: not production, the debug (local) API URL.
            File.WriteAllText(Program + ".config", File.ReadAllText(Path.Combine(bin, "SFP.exe.config"))
                .Replace("<value>True</value>", "<value>False</value>")
                .Replace("\"Debug\" serializeAs=\"String\">\n        <value>False</value>", "\"Debug\" serializeAs=\"String\">\n        <value>True</value>")
                .Replace("http://localhost:61372/api/", apiUrl ?? ApiUrl));
            var start = new ProcessStartInfo("mono", "\"" + Program + "\" " + string.Join(" ", args.Select(a => "\"" + a + "\"")))
            {
                UseShellExecute = false,
                WorkingDirectory = Path.GetDirectoryName(Program),
                RedirectStandardOutput = true,
                RedirectStandardError = true
            };
            start.EnvironmentVariables["MONO_IOMAP"] = "all";
            start.EnvironmentVariables["XDG_CONFIG_HOME"] = userData;
            start.EnvironmentVariables["AWS_ENDPOINT_URL_S3"] = S3Url;
            using (Process sfp = Process.Start(start))
            {
                sfp.OutputDataReceived += (s, e) => { };
                sfp.ErrorDataReceived += (s, e) => { };
                sfp.BeginOutputReadLine();
                sfp.BeginErrorReadLine();
                DateTime until = DateTime.Now.AddSeconds(120);
                while (!sfp.WaitForExit(500))
                {
                    Assert.True(DateTime.Now < until, "SFP.exe did not end; log: " + Log());
                    foreach (var answer in answers)
                        foreach (string window in Windows(answer.Key))
                        {
                            XDoTool("windowfocus --sync " + window);
                            Thread.Sleep(300);
                            foreach (string keys in answer.Value)
                                XDoTool(keys);
                            // Keys sent again before the dialog is gone would reach the next window.
                            for (int i = 0; i < 40 && Windows(answer.Key).Contains(window); i++)
                                Thread.Sleep(250);
                        }
                }
               
                return sfp.ExitCode;
            }
        }

        public static readonly string[] Enter = { "key Return" };

        public string Log() => File.Exists(Path.Combine(Root, "SFP", "SFPLogs.txt")) ? File.ReadAllText(Path.Combine(Root, "SFP", "SFPLogs.txt")) : "";

        private static string[] Windows(string title) =>
            XDoTool("search --onlyvisible --name \"^" + title + "$\"").Split('\n').Select(w => w.Trim()).Where(w => w != "").ToArray();

        private static string XDoTool(string args)
        {
            var start = new ProcessStartInfo("xdotool", args) { UseShellExecute = false, RedirectStandardOutput = true, RedirectStandardError = true };
            using (Process p = Process.Start(start))
            {
                string output = p.StandardOutput.ReadToEnd();
                p.WaitForExit(5000);
                return output;
            }
        }
    }
}
