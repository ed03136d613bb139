/*
 * Prints the console start-up report shared by the test consoles and returns how many devices the
 * library knows. It enlarges the console buffer, installs the default error handler, prints the
 * library version, opens the library, prints the main driver version and counts the devices; a
 * failure in these steps prints the error, waits for a key and returns -1. With devices present,
 * it walks each one and prints its name, description, driver name and driver version, and for each
 * sub-device its type, subtype and channel count. Query failures during this walk pause for a key
 * and skip the rest of that item instead of aborting.
 */
using System;
using System.Text;
using meIDS_CS;

namespace meIDSTools
{
    /// <summary>
    /// This sealed class encapsulates generic console helper functions
    /// </summary>
    public sealed class TestConsoleGeneric
    {
        /// <summary>
        /// Flag value handed to meErrorSetDefaultProc when the default error handler is installed.
        /// </summary>
        private const int IDS_ERRHDL_FLAGS = 0x20002;
        private const int IDS_OPEN_DEFAULT = 0;
        /// <summary>
        /// Compared with each device's plug state only to choose the printed label.
        /// </summary>
        private const int ME_PLUGGED_IN = 0x1B0001;

        /// <summary>
        /// This function writes the program start code to the console
        /// </summary>
        /// <returns>Returns the number of ME devices found</returns>
        public static int TestConsoleMEIDSProlog()
        {
            // set a large enough console buffer ...

            // The large buffer keeps the long per-device and per-sub-device listing scrollable in
            // the console. A terminal whose buffer cannot be set (Mono's) keeps its own.
            try { Console.BufferWidth = 120; Console.BufferHeight = 2000; } catch (NotSupportedException) { }

            // Set up the error handler

            meIDS.meErrorSetDefaultProc(IDS_ERRHDL_FLAGS);

            // Query Version Number of the library

            int iVersion;

            // The library version is read before meOpen, so this failure returns without a close.
            int iResult = meIDS.meQueryVersionLibrary(out iVersion);

            if (iResult != meIDS.ME_ERRNO_SUCCESS)
            {
                Console.Write("****    QueryVersionLibrary - Error: {0}    ****\n\n", iResult);

                Console.Write("Press any key to terminate\n\n");
                Console.ReadKey(true);

                return -1;
            }

            // Each version is packed one byte per component, highest byte first. Example:
            // 0x01020304 prints as 1.2.3.4.
            Console.Write("Library version: {0}.{1}.{2}.{3}\n", ((iVersion >> 24) & 0xff), ((iVersion >> 16) & 0xff), ((iVersion >> 8) & 0xff), ((iVersion) & 0xff));

            // Now open the library

            iResult = meIDS.meOpen(IDS_OPEN_DEFAULT);

            if (iResult != meIDS.ME_ERRNO_SUCCESS)
            {
                Console.Write("****    Open - Error: {0}    ****\n\n", iResult);

                Console.Write("Press any key to terminate\n\n");
                Console.ReadKey(true);

                // The error returns after this point close the library again; the caller does not
                // close it in these cases.
                return -1;
            }
            
            // Query Version Number of the Main meIDS driver

            int iDriverVersion;

            // Queried only after a successful meOpen.
            iResult = meIDS.meQueryVersionMainDriver(out iDriverVersion);

            if (iResult != meIDS.ME_ERRNO_SUCCESS)
            {
                Console.Write("****    QueryVersionMainmeIDS - Error: {0}    ****\n\n", iResult);

                Console.Write("Press any key to terminate\n\n");
                Console.ReadKey(true);

                meIDS.meClose(meIDS.ME_CLOSE_NO_FLAGS);
                return -1;
            }
            
            Console.Write("Main meIDS version: {0}.{1}.{2}.{3}\n", ((iDriverVersion >> 24) & 0xff), ((iDriverVersion >> 16) & 0xff), ((iDriverVersion >> 8) & 0xff), ((iDriverVersion) & 0xff));

            // Query Number of Devices

            int iNumberOfDevices;

            iResult = meIDS.meQueryNumberDevices(out iNumberOfDevices);

            if (iResult != meIDS.ME_ERRNO_SUCCESS)
            {
                Console.Write("****    QueryNumberDevices - Error: {0}    ****\n\n", iResult);

                Console.Write("Press any key to terminate\n\n");
                Console.ReadKey(true);

                meIDS.meClose(meIDS.ME_CLOSE_NO_FLAGS);
                return -1;
            }
            
            // Zero devices returns 0 without walking anything.
            if (iNumberOfDevices == 0)
            {
                Console.Write("****    No ME-IDS devices found in system    ****\n\n");

                Console.Write("Press any key to terminate\n\n");
                Console.ReadKey(true);

                return (0);
            }

            Console.Write("Number of Devices: {0}\n\n", iNumberOfDevices);

            // One buffer is reused for the name, description and driver-name queries. Each call
            // gets its Capacity as the size limit, and each printout shows only the latest result.
            StringBuilder sbName = new StringBuilder(1024);
            
            // Iterate all devices

            for (int iDevice = 0; iDevice < iNumberOfDevices; iDevice++)
            {
               int iNumberOfSubdevices;
               int iBusNumber;
               int iVendorID;
               int iDeviceID;
               int iSerialNumber;
               int iBusType;
               int iDeviceNumber;
               int iFunctionNumber;
               int iPlugged;

               // A failure here skips only this device; the loop goes on with the next.
               iResult = meIDS.meQueryInfoDevice(iDevice, out iVendorID, out iDeviceID, out iSerialNumber, out iBusType, out iBusNumber, out iDeviceNumber, out iFunctionNumber, out iPlugged);

               if (iResult != meIDS.ME_ERRNO_SUCCESS)
               {
                   Console.Write("****    meQueryInfoDevice - Error: {0}    ****\n", iResult);

                   Console.Write("Press any key to continue\n\n");
                   Console.ReadKey(true);
               }
               else
               {                   
                   // Devices that are not plugged in are flagged with "! " and reported as
                   // "NOT plugged in".
                   Console.Write("{0}Device: {1} - {2}\n----------\n\n", ((iPlugged == ME_PLUGGED_IN)? "" : "! "), iDevice, ((iPlugged == ME_PLUGGED_IN) ? "Plugged in" : "NOT plugged in"));

                   // The per-device queries are nested, so each runs only if the previous one
                   // succeeded. The first failure pauses for a key and skips the remaining details
                   // of this device.
                   iResult = meIDS.meQueryNameDevice(iDevice, sbName, sbName.Capacity);

                   if (iResult != meIDS.ME_ERRNO_SUCCESS)
                   {
                       Console.Write("****    meQueryNameDevice - Error: {0}    ****\n", iResult);

                       Console.Write("Press any key to continue\n\n");
                       Console.ReadKey(true);
                   }
                   else
                   {
                        Console.Write("    Device name: {0}\n", sbName);

                        // Overwrites the name in sbName, which has already been printed.
                        iResult = meIDS.meQueryDescriptionDevice(iDevice, sbName, sbName.Capacity);

                        if (iResult != meIDS.ME_ERRNO_SUCCESS)
                        {
                            Console.Write("****    meQueryNameDevice - Error: {0}    ****\n", iResult);

                            Console.Write("Press any key to continue\n\n");
                            Console.ReadKey(true);
                        }
                        else
                        {
                            Console.Write("    Device description: {0}\n", sbName);

                            iResult = meIDS.meQueryNameDeviceDriver(iDevice, sbName, sbName.Capacity);

                            if (iResult != meIDS.ME_ERRNO_SUCCESS)
                            {
                                Console.Write("****    meQueryNameDevicemeIDS - Error: {0}    ****\n", iResult);

                                Console.Write("Press any key to continue\n\n");
                                Console.ReadKey(true);
                            }
                            else
                            {
                                Console.Write("    Device meIDS name: {0}\n", sbName);

                                int iDeviceDriverVersion;

                                iResult = meIDS.meQueryVersionDeviceDriver(iDevice, out iDeviceDriverVersion);

                                if (iResult != meIDS.ME_ERRNO_SUCCESS)
                                {
                                    Console.Write("****    meQueryVersionDevicemeIDS - Error: {0}    ****\n", iResult);

                                    Console.Write("Press any key to continue\n\n");
                                    Console.ReadKey(true);
                                }
                                else
                                {
                                    // Same byte-per-component layout as the library version.
                                    Console.Write("    Device meIDS version: : {0}.{1}.{2}.{3}\n", ((iDeviceDriverVersion >> 24) & 0xff), ((iDeviceDriverVersion >> 16) & 0xff), ((iDeviceDriverVersion >> 8) & 0xff), ((iDeviceDriverVersion) & 0xff));

                                    // Sub-devices are listed only when the count query succeeds.
                                    iResult = meIDS.meQueryNumberSubdevices(iDevice, out iNumberOfSubdevices);

                                    if (iResult != meIDS.ME_ERRNO_SUCCESS)
                                    {
                                        Console.Write("****    meQueryNumberSubdevices - Error: {0}    ****\n", iResult);

                                        Console.Write("Press any key to continue\n\n");
                                        Console.ReadKey(true);
                                    }
                                    else
                                    {
                                        Console.Write("    Number of Subdevices: {0}\n\n", iNumberOfSubdevices);

                                        // Iterate subdevices ...

                                        for (int iSubdevice = 0; iSubdevice < iNumberOfSubdevices; iSubdevice++)
                                        {
                                            // Every sub-device index from 0 to count - 1 gets a
                                            // header, even when its type query then fails.
                                            Console.Write("    Subdevice: {0}\n    ------------\n\n", iSubdevice);

                                            int iSubdeviceType;
                                            int iSubdeviceSubtype;

                                            // A failed type query skips the channel count for this
                                            // sub-device only; the loop continues with the next
                                            // one.
                                            iResult = meIDS.meQuerySubdeviceType(iDevice, iSubdevice, out iSubdeviceType, out iSubdeviceSubtype);

                                            if (iResult != meIDS.ME_ERRNO_SUCCESS)
                                            {
                                                Console.Write("****    meQuerySubdeviceType - Error: {0}    ****\n", iResult);

                                                Console.Write("Press any key to continue\n\n");
                                                Console.ReadKey(true);
                                            }
                                            else
                                            {
                                                // Type and subtype are printed as raw hexadecimal
                                                // values.
                                                Console.Write("        Subdevice type:     0x{0:X}\n", iSubdeviceType);
                                                Console.Write("        Subdevice subtype:  0x{0:X}\n", iSubdeviceSubtype);

                                                int iNumberOfChannels;

                                                iResult = meIDS.meQueryNumberChannels(iDevice, iSubdevice, out iNumberOfChannels);

                                                if (iResult != meIDS.ME_ERRNO_SUCCESS)
                                                {
                                                    Console.Write("****    meQueryNumberChannels - Error: {0}    ****\n", iResult);

                                                    Console.Write("Press any key to continue\n\n");
                                                    Console.ReadKey(true);
                                                }
                                                else Console.Write("        Number of channels: {0}\n\n", iNumberOfChannels);
                                            }
                                        }

                                        // Blank lines separate one device's sub-device list from
                                        // the next device's header.
                                        Console.Write("\n\n");
                                    }
                                }
                            }
                        }
                   }
               }
            }

            // The total number of devices is returned, including ones whose queries failed or
            // that are not plugged in. Callers must filter by plug state themselves.
            return (iNumberOfDevices);
        }
    }
}
