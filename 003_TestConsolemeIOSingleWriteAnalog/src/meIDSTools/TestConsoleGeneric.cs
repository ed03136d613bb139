/*
 * Sets up the meIDS library for a test console and prints a list of the hardware it finds. The one
 * static method sizes the console and installs the library's default error handler. It then prints
 * the library version, opens the library and prints the main driver version. Next it walks each
 * device index and, within each device, each subdevice index, printing names, versions, types and
 * channel counts. A failed query prints its error code and waits for a key; failures before the
 * device loop end the method with -1, while failures inside the loop skip only the current device
 * or subdevice.
 */
using System;
using meIDS_CS;

namespace meIDSTools
{
    public sealed class TestConsoleGeneric
    {
        /// <summary>
        /// Returns -1 when a step before the device loop fails, 0 when no device is found, and
        /// otherwise the device count, even if some devices could not be queried. On the positive
        /// path meClose is not called, so closing the library is left to the caller.
        /// </summary>
        public static int TestConsoleMEIDSProlog()
        {
            // The wide, tall buffer keeps long listings from wrapping or scrolling out of reach.
            // A terminal whose buffer cannot be set (Mono's) keeps its own.
            try { Console.BufferWidth = 120; Console.BufferHeight = 2000; } catch (NotSupportedException) { }

            // This must come before any other library call so that its error handling applies to
            // all of them.
            meIDS.meErrorSetDefaultProc(0x00020002);

            int version;
            // This query runs before meOpen, so its error path has nothing to close and returns
            // without meClose.
            int error = meIDS.meQueryVersionLibrary(out version);
            if (error != meIDS.ME_ERRNO_SUCCESS)
            {
                Console.Write("****    QueryVersionLibrary - Error: {0}    ****\n\n",
                                error);

                Console.Write("Press any key to terminate\n\n");
                Console.ReadKey(true);
                return -1;
            }

            // The version is packed one byte per field, most significant first: 0x01020304 prints
            // as 1.2.3.4.
            Console.Write("Library version: {0}.{1}.{2}.{3}\n",
                (version >> 24) & 0xFF,
                (version >> 16) & 0xFF,
                (version >> 8) & 0xFF,
                version & 0xFF);


            // Both setup error paths after this point call meClose(0) to undo this open before
            // returning -1.
            error = meIDS.meOpen(0);
            if (error != meIDS.ME_ERRNO_SUCCESS)
            {
                Console.Write("****    Open - Error: {0}    ****\n\n",
                                error);

                Console.Write("Press any key to terminate\n\n");
                Console.ReadKey(true);
                return -1;
            }

            // The same version variable is reused; its earlier value has already been printed.
            error = meIDS.meQueryVersionMainDriver(out version);
            if (error != meIDS.ME_ERRNO_SUCCESS)
            {
                Console.Write("****    QueryVersionMainmeIDS - Error: {0}    ****\n\n",
                                error);

                Console.Write("Press any key to terminate\n\n");
                Console.ReadKey(true);
                meIDS.meClose(0);
                return -1;
            }

            Console.Write("Main meIDS version: {0}.{1}.{2}.{3}\n",
                (version >> 24) & 0xFF,
                (version >> 16) & 0xFF,
                (version >> 8) & 0xFF,
                version & 0xFF);

            int NumberDevices;
            error = meIDS.meQueryNumberDevices(out NumberDevices);
            if (error != meIDS.ME_ERRNO_SUCCESS)
            {
                Console.Write("****    QueryNumberDevices - Error: {0}    ****\n\n",
                                error);

                Console.Write("Press any key to terminate\n\n");
                Console.ReadKey(true);
                meIDS.meClose(0);
                return -1;
            }

            // An empty system is not treated as an error: the method returns 0 rather than -1, so
            // a caller can tell no devices apart from a failed setup.
            if (NumberDevices == 0)
            {
                Console.Write("****    No ME-IDS devices found in system    ****\n\n");
                Console.Write("Press any key to terminate\n\n");
                Console.ReadKey(true);
                return 0;
            }

            Console.Write("Number of Devices: {0}\n\n", NumberDevices);

            // One buffer of capacity 1024 holds the name, description and driver name of every
            // device in turn; each query overwrites it, and its capacity is passed as the size the
            // library may fill.
            var name         = new System.Text.StringBuilder(1024);
            // These are out parameters, so each meQueryInfoDevice call assigns all of them; of
            // these, only plugged is read afterwards.
            int vendorId     = 0;
            int deviceId     = 0;
            int serialNo     = 0;
            int busType      = 0;
            int busNo        = 0;
            int devNo        = 0;
            int funcNo       = 0;
            int plugged      = 0;

            // Devices are addressed by index 0 to NumberDevices-1; a device whose query fails is
            // reported and skipped with continue, so later devices are still listed.
            for (int i = 0; i < NumberDevices; i++)
            {
                error = meIDS.meQueryInfoDevice (i,
                                                 out vendorId,
                                                 out deviceId,
                                                 out serialNo,
                                                 out busType,
                                                 out busNo,
                                                 out devNo,
                                                 out funcNo,
                                                 out plugged);
                if (error != meIDS.ME_ERRNO_SUCCESS)
                {
                    Console.Write("****    meQueryInfoDevice - Error: {0}    ****\n",
                                    error);

                    Console.Write("Press any key to continue\n\n");
                    Console.ReadKey(true);
                    continue;
                }

                // Only a plugged value equal to 0x001B0001 counts as plugged in; any other value
                // prints the NOT message and puts "! " in front of the line so it stands out.
                Console.Write("{0}Device: {1} - {2}\n",
                    (plugged == 0x001B0001) ? "" : "! ",
                    i,
                    (plugged == 0x001B0001) ? "Plugged in" : "NOT plugged in");

                Console.Write("----------\n\n");

                // A failure here, or in any later per-device query, skips the rest of this device,
                // including its subdevice listing.
                error = meIDS.meQueryNameDevice(i, name, name.Capacity);
                if (error != meIDS.ME_ERRNO_SUCCESS)
                {
                    Console.Write("****    meQueryNameDevice - Error: {0}    ****\n",
                                    error);

                    Console.Write("Press any key to continue\n\n");
                    Console.ReadKey(true);
                    continue;
                }
                Console.Write("    Device name: {0}\n", name);

                error = meIDS.meQueryDescriptionDevice (i, name, name.Capacity);
                if (error != meIDS.ME_ERRNO_SUCCESS)
                {
                    Console.Write("****    meQueryNameDevice - Error: {0}    ****\n",
                                    error);

                    Console.Write("Press any key to continue\n\n");
                    Console.ReadKey(true);
                    continue;
                }
                Console.Write("    Device description: {0}\n", name);

                error = meIDS.meQueryNameDeviceDriver (i, name, name.Capacity);
                if (error != meIDS.ME_ERRNO_SUCCESS)
                {
                    Console.Write("****    meQueryNameDevicemeIDS - Error: {0}    ****\n",
                                    error);

                    Console.Write("Press any key to continue\n\n");
                    Console.ReadKey(true);
                    continue;
                }
                Console.Write("    Device meIDS name: {0}\n", name);

                // This value is split into four bytes the same way as the library version.
                error = meIDS.meQueryVersionDeviceDriver(i, out version);
                if (error != meIDS.ME_ERRNO_SUCCESS)
                {
                    Console.Write("****    meQueryVersionDevicemeIDS - Error: {0}    ****\n",
                                    error);

                    Console.Write("Press any key to continue\n\n");
                    Console.ReadKey(true);
                    continue;
                }
                Console.Write("    Device meIDS version: : {0}.{1}.{2}.{3}\n",
                    (version >> 24) & 0xFF,
                    (version >> 16) & 0xFF,
                    (version >> 8) & 0xFF,
                    version & 0xFF);

                int NumberSubdevices;
                // The count returned here bounds the inner loop; a count of zero prints no
                // subdevice blocks.
                error = meIDS.meQueryNumberSubdevices (i, out NumberSubdevices);
                if (error != meIDS.ME_ERRNO_SUCCESS)
                {
                    Console.Write("****    meQueryNumberSubdevices - Error: {0}    ****\n",
                                    error);

                    Console.Write("Press any key to continue\n\n");
                    Console.ReadKey(true);
                    continue;
                }
                Console.Write("    Number of Subdevices: {0}\n\n", NumberSubdevices);

                // Subdevices are indexed 0 to NumberSubdevices-1 within device i; a failed query
                // moves on to the next subdevice of the same device rather than to the next
                // device.
                for (int j = 0; j < NumberSubdevices; j++)
                {
                    Console.Write("    Subdevice: {0}\n", j);
                    Console.Write("    ------------\n\n");

                    int subdeviceType;
                    int subdeviceSubtype;
                    error = meIDS.meQuerySubdeviceType (i,
                                                        j,
                                                        out subdeviceType,
                                                        out subdeviceSubtype);
                    if (error != meIDS.ME_ERRNO_SUCCESS)
                    {
                        Console.Write("****    meQuerySubdeviceType - Error: {0}    ****\n",
                                        error);

                        Console.Write("Press any key to continue\n\n");
                        Console.ReadKey(true);
                        continue;
                    }

                    // Type and subtype are printed in hexadecimal exactly as the library returns
                    // them, without decoding.
                    Console.Write("        Subdevice type:     0x{0:X}\n", subdeviceType);
                    Console.Write("        Subdevice subtype:  0x{0:X}\n", subdeviceSubtype);

                    int NumberChannels;
                    error = meIDS.meQueryNumberChannels (i,
                                                         j,
                                                         out NumberChannels);
                    if (error != meIDS.ME_ERRNO_SUCCESS)
                    {
                        Console.Write("****    meQueryNumberChannels - Error: {0}    ****\n",
                                        error);

                        Console.Write("Press any key to continue\n\n");
                        Console.ReadKey(true);
                        continue;
                    }

                    Console.Write("        Number of channels: {0}\n\n", NumberChannels);
                }
                // Two blank lines separate one device's listing from the next.
                Console.Write("\n\n");
            }

            // The full count is returned even if the loop above skipped some devices because of
            // errors.
            return NumberDevices;
        }
    }
}
