/*
 * Returns 2 without doing anything when not given exactly four arguments, otherwise 0. The trace
 * client is disposed before the other steps run. The address decides the range type: text with a
 * colon is read as IPv6.
 */
using System;
using System.IO;
using Dortarix.Tools;
using Dortarix.Tools.Network;
using Dortarix.Tools.Trace;

namespace ToolsExample
{
    /// <summary>
    /// Usage: ToolsExample.exe folder text range ip
    /// Traces a line into folder/Logs, encrypts and decrypts text, and checks ip against range.
    /// </summary>
    public static class Program
    {
        public static int Main(string[] args)
        {
            if (args.Length != 4)
            {
                Console.WriteLine("usage: ToolsExample.exe folder text range ip");
                return 2;
            }
            var parameters = new TraceParameters(Level.Info, false, 0, true, args[0], "", -1, 32, 30, 0, null, true, false);
            using (var trace = new TraceClientBase("example", parameters))
            {
                trace.WriteAll(Level.Info, "example started with ", args.Length, " arguments");
                // GetFiles takes the first match, so this line throws if the trace client wrote no
                // example.*.log file there.
                Console.WriteLine("trace file: " + Directory.GetFiles(Path.Combine(args[0], "Logs"), "example.*.log")[0]);
            }

            string encrypted = AESHelper.EncryptString(args[1]);
            Console.WriteLine("encrypted: " + encrypted);
            Console.WriteLine("decrypted: " + AESHelper.DecryptString(encrypted));

            IPRange range = args[3].Contains(":") ? (IPRange)new IPv6Range(args[2]) : new IPv4Range(args[2]);
            Console.WriteLine(args[3] + (range.IsInRange(args[3]) ? " is in " : " is not in ") + args[2]);
            return 0;
        }
    }
}
