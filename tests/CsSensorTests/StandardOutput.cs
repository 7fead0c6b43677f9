using System;
using System.IO;
using System.Runtime.InteropServices;

namespace CsSensorTests
{
    /// <summary>
    /// Captures what a call writes to the process's standard output stream itself (file
    /// descriptor 1), which Console.SetOut does not reach.
    /// </summary>
    static class StandardOutput
    {
        [DllImport("libc")] static extern int dup(int fd);
        [DllImport("libc")] static extern int dup2(int fd, int fd2);
        [DllImport("libc")] static extern int close(int fd);

        public static string Capture(Action action)
        {
            string file = Path.GetTempFileName();
            int saved = dup(1);
            using (var stream = new FileStream(file, FileMode.Create))
            {
                dup2((int)stream.SafeFileHandle.DangerousGetHandle(), 1);
                try { action(); }
                finally { dup2(saved, 1); close(saved); }
            }
            string text = File.ReadAllText(file);
            File.Delete(file);
            return text;
        }
    }
}
