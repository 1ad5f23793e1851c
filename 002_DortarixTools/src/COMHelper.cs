/*
 * Registers assemblies for COM by running the regasm tool from the current runtime's directory
 * once per assembly, and each run also exports a type library beside the assembly. RegisterForCOM
 * returns true only when every run exits with code 0 within its wait. The first failure, timeout
 * or exception stops the loop and yields false. All tracing goes through a helper that accepts a
 * null tracer.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Runtime.InteropServices;
using Dortarix.Tools.Trace;

namespace Dortarix.Tools
{
    public static class COMHelper
    {
        public static bool RegisterForCOM(string[] assembliesToRegister, TraceClientBase tracer)
        {
            try
            {
                // A null or empty list skips all work and falls through to return false.
                if(assembliesToRegister != null && assembliesToRegister.Length > 0)
                {
                    string frameworkDir = RuntimeEnvironment.GetRuntimeDirectory();
                    WriteLine(tracer, Level.Verbose, "FrameworkDir: " + frameworkDir);
                    string regasmPath = Path.Combine(frameworkDir, "regasm.exe");
                    WriteLine(tracer, Level.Verbose, "Regasm path: " + regasmPath);
                    ProcessStartInfo startInfo = new ProcessStartInfo(regasmPath);                    
                    startInfo.UseShellExecute = false;
                    startInfo.WorkingDirectory = Environment.CurrentDirectory;
                    startInfo.WindowStyle = ProcessWindowStyle.Hidden;
                    startInfo.CreateNoWindow = true;
                    // One Process instance is reused for every assembly, and each run gets the
                    // shared start info with new arguments.
                    using (Process process = new Process())
                    {
                        WriteLine(tracer, Level.Verbose, "Current directory: " + startInfo.WorkingDirectory);
                        foreach (var assemblyToRegister in assembliesToRegister)
                        {
                            // Embedded quotes are removed so the path can be wrapped in quotes.
                            // The type library path replaces each case-sensitive ".dll" with
                            // ".tlb", so "C:\a\x.dll" gives /tlb:"C:\a\x.tlb".
                            startInfo.Arguments = "\"" + assemblyToRegister.Replace("\"", string.Empty) + "\" /tlb:\"" + assemblyToRegister.Replace("\"", string.Empty).Replace(".dll", ".tlb") + "\"";
                            WriteLine(tracer, Level.Verbose, "Regasm argument: " + startInfo.Arguments);
                            process.StartInfo = startInfo;
                            process.Start();
                            // Waits at most 10,000 ms, and a timeout or a nonzero exit code ends
                            // the whole run with false.
                            if (!process.WaitForExit((int)TimeSpan.FromSeconds(10).TotalMilliseconds) || process.ExitCode != 0)
                            {
                                WriteLine(tracer, Level.Warning, "Failed to register assembly " + assemblyToRegister);
                                return false;
                            }
                            WriteLine(tracer, Level.Verbose, "Registered assembly " + assemblyToRegister);
                        }
                    }

                    return true;
                }
            }
            catch (Exception e)
            {
                WriteLine(tracer, Level.Warning, "Exception while registering assemblies in COM: " + e);
            }

            return false;
        }

        #region Private methods

        private static void WriteLine(TraceClientBase tracer, Level level, string line)
        {
            if (tracer != null)
            {
                tracer.WriteLine(level, line);
            }
        }

        #endregion
    }
}
