/*
 * Launches the built console program under mono with a Japanese UTF-8 locale, reads its standard
 * output, and clicks OK on its message boxes through xdotool. One test runs in the build folder,
 * dismisses two boxes and checks the format and order of the candidate lines. The other runs in
 * the temp folder and expects no candidate line.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using Xunit;

namespace ConsoleApplication1.Tests
{
    // Runs ConsoleApplication1.exe as the README starts it, with the HandWrite stand-in beside it.
    public class ProgramTests
    {
        /// <summary>
        /// Resolved four levels up from the test assembly's folder, so it depends on the test
        /// output layout.
        /// </summary>
        static readonly string Bin = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../src/bin/Debug/net48"));

        static Process Start(string folder)
        {
            var info = new ProcessStartInfo("mono", Path.Combine(Bin, "ConsoleApplication1.exe")) {
                WorkingDirectory = folder, UseShellExecute = false,
                RedirectStandardOutput = true, StandardOutputEncoding = Encoding.UTF8 };
            info.EnvironmentVariables["LANG"] = "ja_JP.UTF-8";
            return Process.Start(info);
        }

        static string Xdotool(string args)
        {
            var info = new ProcessStartInfo("xdotool", args) { UseShellExecute = false, RedirectStandardOutput = true };
            using (var p = Process.Start(info)) {
                // Reading to the end before waiting keeps a full output pipe from stalling the
                // wait.
                string output = p.StandardOutput.ReadToEnd();
                Assert.True(p.WaitForExit(20000), "xdotool " + args);
                return output;
            }
        }

        // Waits for a message box and presses its OK button, as a user would.
        static void Answer()
        {
            // --sync blocks until a visible window named exactly OK exists; if several match, only
            // the first id is used.
            string ok = Xdotool("search --sync --onlyvisible --name ^OK$").Split('\n')[0];
            Xdotool("mousemove --window " + ok + " 10 10 click 1");
            // Polls until that box is gone, so the next Answer cannot click the same box again.
            Assert.True(SpinWait.SpinUntil(() => !Xdotool("search --onlyvisible --name ^OK$").Contains(ok), 20000));
        }

        [Fact]
        public void PrintsTheSampleCandidatesWithHeFirst()
        {
            var p = Start(Bin);
            Answer();
            Answer();
            // Output is read before the exit wait, for the same pipe reason as in Xdotool.
            string output = p.StandardOutput.ReadToEnd();
            Assert.True(p.WaitForExit(20000));
            string[] candidates = output.Split('\n').Where(line => line.Contains("候補")).ToArray();
            Assert.True(candidates.Length > 1, output);
            Assert.StartsWith("   第 1 候補    へ ", candidates[0]);
            Assert.All(candidates, line => Assert.Matches(@"^   第 \d+ 候補    \S         \d+\.\d\d $", line));
        }

        [Fact]
        public void EndsWithNoCandidateWhereThereIsNoDictionary()
        {
            // No box is answered here, so the program must end by itself within 20 seconds.
            var p = Start(Path.GetTempPath());
            Assert.True(p.WaitForExit(20000));
            Assert.DoesNotContain("候補", p.StandardOutput.ReadToEnd());
        }
    }
}
