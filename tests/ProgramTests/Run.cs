/*
 * Starts a console program under Mono with environment variables pointing it at a temporary device
 * description and log file, and captures its standard output on a background thread. Tests either
 * pass all input at once through Piped, or drive a session with Send and WaitFor before calling
 * Finish. The reader thread and Output share one buffer under a lock. Dispose kills a program
 * still running and deletes both temporary files, so each Run belongs in a using block.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Text;
using System.Threading;

namespace ProgramTests
{
    /// <summary>
    /// One console part run as its user runs it: under Mono, on a device description the test
    /// writes, with DEVICE_LOG catching what the device is told to output. Programs that poll the
    /// keyboard run in a pseudo-terminal (script), the others read a pipe.
    /// </summary>
    sealed class Run : IDisposable
    {
        readonly Process process;
        readonly StringBuilder output = new StringBuilder();
        readonly Thread reader;
        readonly string descriptionFile = Path.GetTempFileName();
        readonly string logFile = Path.GetTempFileName();

        public Run(string program, string description, bool terminal = false)
        {
            File.WriteAllText(descriptionFile, description);
            // GetTempFileName creates the file, so it is deleted here; Log then reads empty until
            // the program itself writes a log.
            File.Delete(logFile);
            string exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, program + ".exe");
            // In terminal mode, script runs mono inside a pseudo-terminal and sends its own
            // typescript copy to /dev/null, so only the program's output reaches the pipe.
            ProcessStartInfo info = terminal
                ? new ProcessStartInfo("script", "-qfc \"mono " + exe + "\" /dev/null")
                : new ProcessStartInfo("mono", "\"" + exe + "\"");
            info.UseShellExecute = false;
            info.RedirectStandardInput = true;
            info.RedirectStandardOutput = true;
            info.EnvironmentVariables["DEVICE_DESCRIPTION"] = descriptionFile;
            info.EnvironmentVariables["DEVICE_LOG"] = logFile;
            info.EnvironmentVariables["TERM"] = "xterm";
            process = Process.Start(info);
            // Draining stdout continuously keeps a full pipe from blocking the program; the loop
            // ends when Read returns 0 at end of stream.
            reader = new Thread(() =>
            {
                char[] buffer = new char[4096];
                int n;
                while ((n = process.StandardOutput.Read(buffer, 0, buffer.Length)) > 0)
                    lock (output) output.Append(buffer, 0, n);
            });
            reader.Start();
        }

        /// <summary>Runs a program on a pipe with all its input at once and returns its output.</summary>
        public static string Piped(string program, string description, string input, out string log)
        {
            using (Run run = new Run(program, description))
            {
                run.Send(input);
                // Closing stdin gives the program end of input, so a program reading until input
                // runs out can exit.
                run.process.StandardInput.Close();
                string text = run.Finish();
                log = run.Log;
                return text;
            }
        }

        public string Output
        {
            // Carriage returns are stripped because a pseudo-terminal ends lines with \r\n.
            get { lock (output) return output.ToString().Replace("\r", ""); }
        }

        public string Log
        {
            get { return File.Exists(logFile) ? File.ReadAllText(logFile) : ""; }
        }

        public void Send(string keys)
        {
            process.StandardInput.Write(keys);
            process.StandardInput.Flush();
        }

        /// <summary>Waits until the output holds the text count times.</summary>
        public void WaitFor(string text, int count = 1)
        {
            Stopwatch clock = Stopwatch.StartNew();
            while (Occurrences(Output, text) < count)
            {
                // Fails early rather than waiting 30 seconds once the program has exited and every
                // byte has been read.
                if (clock.Elapsed.TotalSeconds > 30 || (process.HasExited && !reader.IsAlive && Occurrences(Output, text) < count))
                    throw new TimeoutException("Waited for \"" + text + "\" in:\n" + Output);
                Thread.Sleep(50);
            }
        }

        public string Finish()
        {
            if (!process.WaitForExit(30000))
                throw new TimeoutException("The program did not end:\n" + Output);
            // Joining makes sure the reader has appended the last output before it is returned.
            reader.Join();
            return Output;
        }

        public static int Occurrences(string text, string part)
        {
            int count = 0;
            // The search resumes after each match, so matches never overlap: "aa" in "aaaa" counts
            // 2.
            for (int i = text.IndexOf(part, StringComparison.Ordinal); i >= 0; i = text.IndexOf(part, i + part.Length, StringComparison.Ordinal))
                count++;
            return count;
        }

        public void Dispose()
        {
            if (!process.HasExited)
                process.Kill();
            File.Delete(descriptionFile);
            File.Delete(logFile);
        }
    }
}
