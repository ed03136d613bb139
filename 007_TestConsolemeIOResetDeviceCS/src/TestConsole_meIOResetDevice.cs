/*
 * Takes a device count from the shared prolog and, after a keypress, resets each device by index
 * from 0 to that count minus one, then calls meClose.
 */
using System;
using meIDS_CS;

namespace TestConsole_meIOResetDevice_CS
{
    class TestConsole_meIOResetDevice
    {
        static void Main(string[] args)
        {
            // This one has a very specific usage - reset all the devices.
            int nDevices = meIDSTools.TestConsoleGeneric.TestConsoleMEIDSProlog();
            // With a count of zero or less, the program ends at once, with no prompt and no
            // meClose call.
            if (nDevices > 0)
            {
                Console.Write("Press any key to reset all devices\n(and therefore, automatically, all sub-devices).\n\n");
                Console.ReadKey(true);
                for (int nDev = 0; nDev < nDevices; nDev++)
                    meIDS.meIOResetDevice(nDev, 0);

                // Runs only after every device in the loop has been reset.
                meIDS.meClose(0);

                Console.Write("All ME-iDS devices reset\n\n");
                Console.Write("Press any key to terminate\n\n");
                Console.ReadKey(true);
            }
        }
    }
}
