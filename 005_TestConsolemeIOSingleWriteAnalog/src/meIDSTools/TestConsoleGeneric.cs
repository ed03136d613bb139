/*
 * Prints the library and driver versions, opens the library and lists every device with its name,
 * description, driver name and driver version, plus each sub-device's type, subtype and channel
 * count, then returns the device count. It returns -1 when the library version query, the open,
 * the driver version query or the device count fails, closing the library in those failures that
 * come after a successful open. It returns 0 when there are no devices. An error while listing one
 * device skips the rest of that device, and an error on one sub-device skips only that sub-device,
 * each after a key press.
 */
using System;
using System.Text;
using meIDS_CS;

namespace meIDSTools
{
    public sealed class TestConsoleGeneric
    {
        /// <summary>
        /// Main treats a result of 0 or less as the end of the program and uses device indices from
        /// 0 to the result minus one.
        /// </summary>
        public static int TestConsoleMEIDSProlog()
        {
            // A terminal whose buffer cannot be set (Mono's) keeps its own.
            try { Console.BufferWidth = 120; Console.BufferHeight = 2000; } catch (NotSupportedException) { }

            // Sets the library's default error handling before any other library call is made.
            meIDS.meErrorSetDefaultProc(131074);

            int iLibVers;
            int iTmpI = meIDS.meQueryVersionLibrary(out iLibVers);

            if (iTmpI != meIDS.ME_ERRNO_SUCCESS)
            {
                Console.Write("****    QueryVersionLibrary - Error: {0}    ****\n\n", iTmpI);
                Console.Write("Press any key to terminate\n\n");
                Console.ReadKey(true);
                return -1;
            }

            // Each byte of the packed version is one field, highest byte first; for example,
            // 0x01020304 prints as 1.2.3.4.
            Console.Write("Library version: {0}.{1}.{2}.{3}\n", (iLibVers >> 24) & 0x000000FF,
                    (iLibVers >> 16) & 0x000000FF, (iLibVers >> 8) & 0x000000FF, iLibVers & 0x000000FF);

            // The library is opened here and left open on success; Main closes it with meClose(0).
            iTmpI = meIDS.meOpen(0);
            if (iTmpI != meIDS.ME_ERRNO_SUCCESS)
            {
                Console.Write("****    Open - Error: {0}    ****\n\n", iTmpI);
                Console.Write("Press any key to terminate\n\n");
                Console.ReadKey(true);
                return -1;
            }

            int iDriverVers;
            iTmpI = meIDS.meQueryVersionMainDriver(out iDriverVers);
            if (iTmpI != meIDS.ME_ERRNO_SUCCESS)
            {
                Console.Write("****    QueryVersionMainmeIDS - Error: {0}    ****\n\n", iTmpI);
                Console.Write("Press any key to terminate\n\n");
                Console.ReadKey(true);
                // meOpen already succeeded, and callers do not close on -1.
                meIDS.meClose(0);
                return -1;
            }

            Console.Write("Main meIDS version: {0}.{1}.{2}.{3}\n", (iDriverVers >> 24) & 0x000000FF,
                    (iDriverVers >> 16) & 0x000000FF, (iDriverVers >> 8) & 0x000000FF, iDriverVers & 0x000000FF);

            int iDevCount;
            iTmpI = meIDS.meQueryNumberDevices(out iDevCount);
            if (iTmpI != meIDS.ME_ERRNO_SUCCESS)
            {
                Console.Write("****    QueryNumberDevices - Error: {0}    ****\n\n", iTmpI);
                Console.Write("Press any key to terminate\n\n");
                Console.ReadKey(true);
                meIDS.meClose(0);
                return -1;
            }

            if (iDevCount == 0)
            {
                Console.Write("****    No ME-IDS devices found in system    ****\n\n");
                Console.Write("Press any key to terminate\n\n");
                Console.ReadKey(true);
                // Main treats this 0 like an error and ends.
                return 0;
            }

            // #### device(s) found in system ####
            Console.Write("Number of Devices: {0}\n\n", iDevCount);

            // One buffer of 1024 characters is reused for the name, description and driver name,
            // and its Capacity is passed to the library as the buffer size.
            StringBuilder oBuffer = new StringBuilder(1024);

            int iDevIdx;
            for (iDevIdx = 0; iDevIdx < iDevCount; iDevIdx++)
            {
                int iVendorId, iDeviceId, iSerialNo, iBusType;
                int iBusNo, iDevNo;
                int iFuncNo;
                int iPlugged;

                iTmpI = meIDS.meQueryInfoDevice(iDevIdx, out iVendorId, out iDeviceId, out iSerialNo, out iBusType, out iBusNo, out iDevNo, out iFuncNo,
                    out iPlugged);

                // A failed query skips all remaining output for this device, and listing carries
                // on with the next one.
                if (iTmpI != meIDS.ME_ERRNO_SUCCESS)
                {
                    Console.Write("****    meQueryInfoDevice - Error: {0}    ****\n", iTmpI);
                    Console.Write("Press any key to continue\n\n");
                    Console.ReadKey(true);
                    continue;
                }

                // A leading ! marks a device whose iPlugged is not 1769473; such devices are still
                // listed here, whereas Main skips them.
                Console.Write("{0}Device: {1} - {2}\n----------\n\n", iPlugged == 1769473 ? "" : "! ",
                    iDevIdx,
                    iPlugged == 1769473 ? "Plugged in" : "NOT plugged in");

                iTmpI = meIDS.meQueryNameDevice(iDevIdx, oBuffer, oBuffer.Capacity);
                if (iTmpI != meIDS.ME_ERRNO_SUCCESS)
                {
                    Console.Write("****    meQueryNameDevice - Error: {0}    ****\n", iTmpI);
                    Console.Write("Press any key to continue\n\n");
                    Console.ReadKey(true);
                    continue;
                }

                Console.Write("    Device name: {0}\n", oBuffer);

                // Overwrites the name held in oBuffer, which has already been printed.
                iTmpI = meIDS.meQueryDescriptionDevice(iDevIdx, oBuffer, oBuffer.Capacity);
                if (iTmpI != meIDS.ME_ERRNO_SUCCESS)
                {
                    Console.Write("****    meQueryNameDevice - Error: {0}    ****\n", iTmpI);
                    Console.Write("Press any key to continue\n\n");
                    Console.ReadKey(true);
                    continue;
                }

                Console.Write("    Device description: {0}\n", oBuffer);

                iTmpI = meIDS.meQueryNameDeviceDriver(iDevIdx, oBuffer, oBuffer.Capacity);
                if (iTmpI != meIDS.ME_ERRNO_SUCCESS)
                {
                    Console.Write("****    meQueryNameDevicemeIDS - Error: {0}    ****\n", iTmpI);
                    Console.Write("Press any key to continue\n\n");
                    Console.ReadKey(true);
                    continue;
                }

                Console.Write("    Device meIDS name: {0}\n", oBuffer);

                int iTemp;
                iTmpI = meIDS.meQueryVersionDeviceDriver(iDevIdx, out iTemp);
                if (iTmpI != meIDS.ME_ERRNO_SUCCESS)
                {
                    Console.Write("****    meQueryVersionDevicemeIDS - Error: {0}    ****\n", iTmpI);
                    Console.Write("Press any key to continue\n\n");
                    Console.ReadKey(true);
                    continue;
                }

                Console.Write("    Device meIDS version: : {0}.{1}.{2}.{3}\n", (iTemp >> 24) & 0x000000FF,
                    (iTemp >> 16) & 0x000000FF, (iTemp >> 8) & 0x000000FF, iTemp & 0x000000FF);


                int iSubdevCount;
                iTmpI = meIDS.meQueryNumberSubdevices(iDevIdx, out iSubdevCount);
                if (iTmpI != meIDS.ME_ERRNO_SUCCESS)
                {
                    Console.Write("****    meQueryNumberSubdevices - Error: {0}    ****\n", iTmpI);
                    Console.Write("Press any key to continue\n\n");
                    Console.ReadKey(true);
                    continue;
                }

                Console.Write("    Number of Subdevices: {0}\n\n", iSubdevCount);

                int iSubDevIdx;
                // An error on one sub-device moves on to the next sub-device, not to the next
                // device.
                for (iSubDevIdx = 0; iSubDevIdx < iSubdevCount; iSubDevIdx++)
                {
                    Console.Write("    Subdevice: {0}\n    ------------\n\n", iSubDevIdx);
                    int iType, iSubtype;
                    iTmpI = meIDS.meQuerySubdeviceType(iDevIdx, iSubDevIdx, out iType, out iSubtype);
                    if (iTmpI != meIDS.ME_ERRNO_SUCCESS)
                    {
                        Console.Write("****    meQuerySubdeviceType - Error: {0}    ****\n", iTmpI);
                        Console.Write("Press any key to continue\n\n");
                        Console.ReadKey(true);
                        continue;
                    }

                    // Type and subtype are printed in hex.
                    Console.Write("        Subdevice type:     0x{0:X}\n", iType);
                    Console.Write("        Subdevice subtype:  0x{0:X}\n", iSubtype);

                    int iChannels;
                    iTmpI = meIDS.meQueryNumberChannels(iDevIdx, iSubDevIdx, out iChannels);
                    if (iTmpI != meIDS.ME_ERRNO_SUCCESS)
                    {
                        Console.Write("****    meQueryNumberChannels - Error: {0}    ****\n", iTmpI);
                        Console.Write("Press any key to continue\n\n");
                        Console.ReadKey(true);
                        continue;
                    }

                    Console.Write("        Number of channels: {0}\n\n", iChannels);
                }
                Console.Write("\n\n");
            }
            // Returns the count reported by the library, which includes devices whose queries
            // failed and devices that are not plugged in.
            return iDevCount;
        }
    }
}
