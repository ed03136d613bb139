/*
 * Runs the generic console prolog, and on a positive result calls meClose(0) and waits for a
 * keypress before exiting.
 */
using System;
using meIDSTools;

namespace TestConsole_meIDSSystemInfo_CS
{
    class TestConsole_meIDSSystemInfo
    {
        static void Main(string[] args)
        {
            int res = TestConsoleGeneric.TestConsoleMEIDSProlog();
            // A zero or negative result skips both meClose and the prompt.
            if (res <= 0)
            {
                return;
            }
            meIDS_CS.meIDS.meClose(0);
            Console.Write("Press any key to terminate\n\n");
            Console.ReadKey(true);
            return;
        }
    }
}
