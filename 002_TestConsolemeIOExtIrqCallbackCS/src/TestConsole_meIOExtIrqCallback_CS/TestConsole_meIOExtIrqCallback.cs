/*
 * Lists the external-interrupt sub-devices of plugged-in devices, lets the user pick one and a
 * trigger edge, then registers IrqCallback and monitors interrupts until ESC. Main relies on
 * TestConsoleGeneric.TestConsoleMEIDSProlog to open the library and report the device count. It
 * then scans the devices twice: once to count matching sub-devices and size an array, and once to
 * fill that array with indexes and supported start commands. A session loop repeats selection,
 * meIOIrqSetCallback, meIOIrqStart, a keyboard wait and meIOIrqStop. The library is closed with
 * meClose on each normal exit path that follows a prolog reporting devices.
 */
using System;
using meIDS_CS;
using meIDSTools;


namespace TestConsole_meIOExtIrqCallback_CS
{
    class TestConsole_meIOExtIrqCallback
    {
        /// <summary>
        /// Only devices that report this plug state are scanned for sub-devices; the prolog prints
        /// every other device as "NOT plugged in".
        /// </summary>
        private const int ME_PLUGGED_IN = 0x1B0001;
        /// <summary>
        /// Type and subtype pair passed to meQuerySubdeviceByType in both scans; only sub-devices
        /// matching both are collected.
        /// </summary>
        private const int ME_TYPE_IRQ = 0x180007;
        private const int ME_SUBTYPE_IRQ_EXT = 0x190004;

        /// <summary>
        /// Capability bits tested in the value from meQuerySubdeviceCaps; each set bit adds one
        /// start command to a sub-device's edge list.
        /// </summary>
        private const int ME_CAPS_IRQ_EXT_RISING_EDGE = 1;
        private const int ME_CAPS_IRQ_EXT_FALLING_EDGE = 2;
        private const int ME_CAPS_IRQ_EXT_ANY_EDGE = 4;

        /// <summary>
        /// Start commands stored in m_arrEdgeTypes, compared to choose the printed edge name, and
        /// passed to meIOIrqStart as the trigger edge.
        /// </summary>
        private const int ME_IRQ_CMD_START_EDGE_RISING = 0xC0001;
        private const int ME_IRQ_CMD_START_EDGE_FALLING = 0xC0002;
        private const int ME_IRQ_CMD_START_EDGE_ANY = 0xC0003;

        /// <summary>
        /// Passed to meIOIrqStart for every monitoring session, whichever sub-device is chosen.
        /// </summary>
        private const int ME_IRQ_EXT_DIGITAL_INPUT_0 = 0xB0003;

        /// <summary>
        /// Zero values passed as flag or mode arguments to meClose, meIOIrqSetCallback,
        /// meIOIrqStart and meIOIrqStop.
        /// </summary>
        private const int IDS_CLOSE_DEFAULT = 0;
        private const int IDS_CALLBACK_DEFAULT = 0;
        private const int ME_IRQ_SINGLE = 0;
        private const int IDS_IRQ_DEFAULT = 0;
        private const int ME_IRQ_DISABLE = 0;
        private const int IDS_DISABLE_DEFAULT = 0;

        /// <summary>
        /// One entry per external-IRQ sub-device found. It holds the device and sub-device indexes
        /// used for every later call, plus the start commands the sub-device supports.
        /// m_arrEdgeTypes always has three slots, one per capability bit; only the first
        /// m_iNumberOfEdgeTypes entries are valid, and the rest stay 0.
        /// </summary>
        struct SExtIrqSubddevice
        {
            public int m_iDeviceIndex;
            public int m_iSubdeviceIndex;
            public int m_iNumberOfEdgeTypes;
            public int[] m_arrEdgeTypes;
        };

        static void Main(string[] args)
        {
            // The prolog returns -1 on a setup failure and 0 when no devices exist; only a
            // positive count leads into the scan.
            int iNumberOfDevices = TestConsoleGeneric.TestConsoleMEIDSProlog();

            if (iNumberOfDevices > 0)
            {
                // Find available Ext IRQ devices and sub-devices

                int iNumberOfExtIRQSubdevices = 0;

                int iResult = meIDS.ME_ERRNO_SUCCESS;

                for (int iIndex = 0; iIndex < iNumberOfDevices; iIndex++)
                {
                    int iVendorID;
                    int iDeviceID;
                    int iSerialNumber;
                    int iBusType;
                    int iBusNumber;
                    int iDeviceNumber;
                    int iFunctionNumber;
                    int iPlugged;
                    
                    // Only the plug state is used from this query; a device that is not plugged in
                    // is passed over without looking at its sub-devices.
                    iResult = meIDS.meQueryInfoDevice(iIndex, out iVendorID, out iDeviceID, out iSerialNumber, out iBusType, out iBusNumber, out iDeviceNumber, out iFunctionNumber, out iPlugged);

                    if (iPlugged == ME_PLUGGED_IN)
                    {
                        int iNumberOfSubdevices;

                        int iSubdevice = 0;

                        // The sub-device count bounds the search loop below.
                        iResult = meIDS.meQueryNumberSubdevices(iIndex, out iNumberOfSubdevices);

                        // iSubdevice is both the index handed to the query and its out result, so
                        // after each hit it holds the found index, and incrementing it moves the
                        // next query past that sub-device. The loop ends when the query stops
                        // reporting success or the index reaches the count.
                        while (meIDS.meQuerySubdeviceByType(iIndex, iSubdevice, ME_TYPE_IRQ, ME_SUBTYPE_IRQ_EXT, out iSubdevice) == meIDS.ME_ERRNO_SUCCESS)
                        {
                            iNumberOfExtIRQSubdevices++;

                            if (++iSubdevice >= iNumberOfSubdevices)
                            {
                                break;
                            }                            
                        }
                    }
                }

                // With none found, the program waits for a key and closes the library without
                // entering the menu.
                if (iNumberOfExtIRQSubdevices == 0)
                {
                    Console.Write("****    No AI sub-devices found in system    ****\n\n", iResult);
                    Console.Write("Press any key to terminate\n\n");
                    Console.ReadKey(true);

                    meIDS.meClose(IDS_CLOSE_DEFAULT);
                }
                else
                {
                    // Fill a structure with required information

                    SExtIrqSubddevice[] arrsExtIRQdevices = new SExtIrqSubddevice[iNumberOfExtIRQSubdevices];

                    // The counter is reset and reused as the write index. This second scan must
                    // find the same sub-devices in the same order as the first, so that the array
                    // sized by the first scan is filled exactly.
                    iNumberOfExtIRQSubdevices = 0;

                    for (int iIndex = 0; iIndex < iNumberOfDevices; iIndex++)
                    {
                        int iVendorID;
                        int iDeviceID;
                        int iSerialNumber;
                        int iBusType;
                        int iBusNumber;
                        int iDeviceNumber;
                        int iFunctionNumber;
                        int iPlugged;

                        iResult = meIDS.meQueryInfoDevice(iIndex, out iVendorID, out iDeviceID, out iSerialNumber, out iBusType, out iBusNumber, out iDeviceNumber, out iFunctionNumber, out iPlugged);

                        if (iPlugged == ME_PLUGGED_IN)
                        {
                            int iNumberOfSubdevices;

                            int iSubdevice = 0;

                            iResult = meIDS.meQueryNumberSubdevices(iIndex, out iNumberOfSubdevices);

                            while (meIDS.meQuerySubdeviceByType(iIndex, iSubdevice, ME_TYPE_IRQ, ME_SUBTYPE_IRQ_EXT, out iSubdevice) == meIDS.ME_ERRNO_SUCCESS)
                            {
                                arrsExtIRQdevices[iNumberOfExtIRQSubdevices] = new SExtIrqSubddevice();

                                arrsExtIRQdevices[iNumberOfExtIRQSubdevices].m_iDeviceIndex = iIndex;
                                arrsExtIRQdevices[iNumberOfExtIRQSubdevices].m_iSubdeviceIndex = iSubdevice;
                                // Three slots suffice because exactly three capability bits are
                                // tested.
                                arrsExtIRQdevices[iNumberOfExtIRQSubdevices].m_arrEdgeTypes = new int[3];

                                int iCaps;

                                iResult = meIDS.meQuerySubdeviceCaps(iIndex, iSubdevice, out iCaps);

                                // Supported commands are packed from slot 0 in the fixed order
                                // rising, falling, any. Example: iCaps 5 sets bits 1 and 4, giving
                                // {RISING, ANY, 0} and a count of 2; iCaps 2 gives {FALLING, 0, 0}
                                // and a count of 1.
                                int iIndexE = 0;
                                if ((iCaps & ME_CAPS_IRQ_EXT_RISING_EDGE) == ME_CAPS_IRQ_EXT_RISING_EDGE)
                                {
                                    arrsExtIRQdevices[iNumberOfExtIRQSubdevices].m_arrEdgeTypes[iIndexE] = ME_IRQ_CMD_START_EDGE_RISING;
                                    iIndexE++;
                                }

                                if ((iCaps & ME_CAPS_IRQ_EXT_FALLING_EDGE) == ME_CAPS_IRQ_EXT_FALLING_EDGE)
                                {
                                    arrsExtIRQdevices[iNumberOfExtIRQSubdevices].m_arrEdgeTypes[iIndexE] = ME_IRQ_CMD_START_EDGE_FALLING;
                                    iIndexE++;
                                }

                                if ((iCaps & ME_CAPS_IRQ_EXT_ANY_EDGE) == ME_CAPS_IRQ_EXT_ANY_EDGE)
                                {
                                    arrsExtIRQdevices[iNumberOfExtIRQSubdevices].m_arrEdgeTypes[iIndexE] = ME_IRQ_CMD_START_EDGE_ANY;
                                    iIndexE++;
                                }

                                // Number of valid slots; every later loop and prompt over the edge
                                // list stops here.
                                arrsExtIRQdevices[iNumberOfExtIRQSubdevices].m_iNumberOfEdgeTypes = iIndexE;

                                iNumberOfExtIRQSubdevices++;

                                // Same stop rule as the counting pass, which keeps both passes in
                                // step.
                                if (++iSubdevice >= iNumberOfSubdevices)
                                {
                                    break;
                                }
                            }
                        }
                    }

                    Console.Write("{0} External IRQ sub-devices found in System\n\n", iNumberOfExtIRQSubdevices);

                    // The 1-based numbers printed here match the numbers the selection prompt
                    // accepts.
                    for (int iIndex = 0; iIndex < iNumberOfExtIRQSubdevices; iIndex++)
                    {
                        Console.Write("{0}.   Device: {1}  Sub-device: {2} Supports ", iIndex + 1, arrsExtIRQdevices[iIndex].m_iDeviceIndex, arrsExtIRQdevices[iIndex].m_iSubdeviceIndex);

                        for (int iIndexE = 0; iIndexE < arrsExtIRQdevices[iIndex].m_iNumberOfEdgeTypes; iIndexE++)
                        {
                            // Any value other than rising or falling is printed as any edge.
                            if (arrsExtIRQdevices[iIndex].m_arrEdgeTypes[iIndexE] == ME_IRQ_CMD_START_EDGE_RISING)
                            {
                                Console.Write("Rising edge");
                            }
                            else if (arrsExtIRQdevices[iIndex].m_arrEdgeTypes[iIndexE] == ME_IRQ_CMD_START_EDGE_FALLING)
                            {
                                Console.Write("Falling edge");
                            }
                            else
                            {
                                Console.Write("Any edge");
                            }

                            // A separator goes between entries and a line break after the last
                            // one.
                            if (iIndexE < arrsExtIRQdevices[iIndex].m_iNumberOfEdgeTypes - 1)
                            {
                                Console.Write(", ");
                            }
                            else
                            {
                                Console.Write("\n");
                            }
                        }
                    }

                    Console.Write("Press any key to continue\n");
                    Console.ReadKey(true);
                    Console.Write("\n\n");

                    int iChoice;

                    bool bExitLoop = false;

                    // Each iteration is one session: choose a sub-device and an edge, monitor,
                    // stop. It repeats until the user enters an empty line at a prompt or presses
                    // ESC after a session.
                    while (true)
                    {
                        // Reset every session so that with a single sub-device, where no prompt is
                        // shown, index 0 is used.
                        iChoice = 0;

                        if (iNumberOfExtIRQSubdevices > 1)
                        {
                            while (true)
                            {
                                Console.Write("Choose Subdevice:\n\n");

                                for (int iIndex = 0; iIndex < iNumberOfExtIRQSubdevices; iIndex++)
                                {
                                    Console.Write("{0}.   Device: {1}  Sub-device: {2} Supports ", iIndex + 1, arrsExtIRQdevices[iIndex].m_iDeviceIndex, arrsExtIRQdevices[iIndex].m_iSubdeviceIndex);

                                    for (int iIndexE = 0; iIndexE < arrsExtIRQdevices[iIndex].m_iNumberOfEdgeTypes; iIndexE++)
                                    {
                                        if (arrsExtIRQdevices[iIndex].m_arrEdgeTypes[iIndexE] == ME_IRQ_CMD_START_EDGE_RISING)
                                        {
                                            Console.Write("Rising edge");
                                        }
                                        else if (arrsExtIRQdevices[iIndex].m_arrEdgeTypes[iIndexE] == ME_IRQ_CMD_START_EDGE_FALLING)
                                        {
                                            Console.Write("Falling edge");
                                        }
                                        else
                                        {
                                            Console.Write("Any edge");
                                        }

                                        if (iIndexE < arrsExtIRQdevices[iIndex].m_iNumberOfEdgeTypes - 1)
                                        {
                                            Console.Write(", ");
                                        }
                                        else
                                        {
                                            Console.Write("\n");
                                        }
                                    }
                                }

                                Console.Write("\nYour choice (1 - {0}) (RETURN to terminate): ", iNumberOfExtIRQSubdevices);

                                string strChoice = Console.ReadLine(); Console.Write("\n\n");

                                // An empty line sets bExitLoop; the flag is checked after each
                                // nested loop so that the break reaches the session loop.
                                if (strChoice.Length == 0)
                                {
                                    bExitLoop = true;
                                    break;
                                }

                                // Unparsable input leaves 0, which fails the range check and
                                // repeats the prompt. Example: with 3 sub-devices, "abc" or "4"
                                // repeats it, while "2" is accepted and becomes index 1 below.
                                int.TryParse(strChoice, out iChoice);

                                if ((iChoice >= 1) && (iChoice <= iNumberOfExtIRQSubdevices))
                                {
                                    break;
                                }
                            }

                            if (bExitLoop)
                            {
                                break;
                            }

                            // Converts the 1-based answer to an array index.
                            iChoice--;
                        }

                        if (bExitLoop)
                        {
                            break;
                        }

                        // With only one supported edge no prompt is shown, and slot 0 is used.
                        int iEdgeType = 0;

                        if (arrsExtIRQdevices[iChoice].m_iNumberOfEdgeTypes > 1)
                        {
                            while (true)
                            {
                                Console.Write("Choose trigger edge:\n\n");

                                for (int iIndex = 0; iIndex < arrsExtIRQdevices[iChoice].m_iNumberOfEdgeTypes; iIndex++)
                                {
                                    Console.Write("    {0}.   ", iIndex + 1);

                                    if (arrsExtIRQdevices[iChoice].m_arrEdgeTypes[iIndex] == ME_IRQ_CMD_START_EDGE_RISING)
                                    {
                                        Console.Write("Rising edge\n");
                                    }
                                    else if (arrsExtIRQdevices[iChoice].m_arrEdgeTypes[iIndex] == ME_IRQ_CMD_START_EDGE_FALLING)
                                    {
                                        Console.Write("Falling edge\n");
                                    }
                                    else
                                    {
                                        Console.Write("Any edge\n");
                                    }
                                }

                                Console.Write("\nYour choice (1 - {0}) (RETURN to terminate): ", arrsExtIRQdevices[iChoice].m_iNumberOfEdgeTypes);

                                string strChoice = Console.ReadLine(); Console.Write("\n\n");

                                if (strChoice.Length == 0)
                                {
                                    bExitLoop = true;
                                    break;
                                }

                                // Same parsing rule as the sub-device prompt: 0 or out-of-range
                                // input repeats the question.
                                int.TryParse(strChoice, out iEdgeType);

                                if ((iEdgeType >= 1) && (iEdgeType <= arrsExtIRQdevices[iChoice].m_iNumberOfEdgeTypes))
                                {
                                    break;
                                }
                            }

                            if (bExitLoop)
                            {
                                break;
                            }

                            // Turns the 1-based answer into an index into m_arrEdgeTypes.
                            iEdgeType--;
                        }

                        if (bExitLoop)
                        {
                            break;
                        }

                        // Wraps IrqCallback in the library's delegate type so it can be
                        // registered.
                        meIDS.meIOIrqCB_t pIrqCallback = new meIDS.meIOIrqCB_t(IrqCallback);

                        // The callback is registered for the chosen sub-device before meIOIrqStart
                        // is called, with a zero context pointer and default flags.
                        iResult = meIDS.meIOIrqSetCallback(arrsExtIRQdevices[iChoice].m_iDeviceIndex, arrsExtIRQdevices[iChoice].m_iSubdeviceIndex, pIrqCallback, IntPtr.Zero, IDS_CALLBACK_DEFAULT);

                        Console.Write("Ready to monitor ");
                        
                        // The message names the start command that is passed to meIOIrqStart
                        // below.
                        if (arrsExtIRQdevices[iChoice].m_arrEdgeTypes[iEdgeType] == ME_IRQ_CMD_START_EDGE_RISING)
                        {
                            Console.Write("Rising edge ");
                        }
                        else if (arrsExtIRQdevices[iChoice].m_arrEdgeTypes[iEdgeType] == ME_IRQ_CMD_START_EDGE_FALLING)
                        {
                            Console.Write("Falling edge ");
                        }
                        else
                        {
                            Console.Write("Any edge ");
                        }

                        Console.Write("on Device: {0}, Subdevice: {1}\n\n", arrsExtIRQdevices[iChoice].m_iDeviceIndex, arrsExtIRQdevices[iChoice].m_iSubdeviceIndex);

                        Console.Write("Press any key to start monitoring external interrupts\n\n");
                        Console.Write("Press the ESC key at any time to stop monitoring interrupts\n\n");
                        Console.ReadKey(true);

                        // Starts single-mode interrupt handling on the chosen sub-device with the
                        // selected start command. A failure closes the library and ends the
                        // program instead of returning to the menu.
                        iResult = meIDS.meIOIrqStart(arrsExtIRQdevices[iChoice].m_iDeviceIndex, arrsExtIRQdevices[iChoice].m_iSubdeviceIndex, ME_IRQ_SINGLE, ME_IRQ_EXT_DIGITAL_INPUT_0, arrsExtIRQdevices[iChoice].m_arrEdgeTypes[iEdgeType], 0, IDS_IRQ_DEFAULT);
                        
                        if (iResult != meIDS.ME_ERRNO_SUCCESS)
                        {
                            Console.Write("****    meIOIrqStart - Error: {0}    ****\n\n", iResult);

                            Console.Write("Press any key to terminate\n\n");
                            Console.ReadKey(true);

                            meIDS.meClose(IDS_CLOSE_DEFAULT);

                            return;
                        }

                        Console.Write("Monitoring interrupts\n\n");

                        // This loop only watches the keyboard, and interrupt reports are printed
                        // by IrqCallback. Keys other than ESC are read and discarded.
                        while (true)
                        {
                            if (Console.KeyAvailable)
                            {
                                ConsoleKeyInfo consoleKeyInfo = Console.ReadKey(true);

                                if (consoleKeyInfo.Key == ConsoleKey.Escape)
                                {
                                    break;
                                }
                            }
                        }

                        // Disables the interrupt on the same sub-device. As with the start, a
                        // failure closes the library and ends the program.
                        iResult = meIDS.meIOIrqStop(arrsExtIRQdevices[iChoice].m_iDeviceIndex, arrsExtIRQdevices[iChoice].m_iSubdeviceIndex, ME_IRQ_DISABLE, IDS_DISABLE_DEFAULT);

                        if (iResult != meIDS.ME_ERRNO_SUCCESS)
                        {
                            Console.Write("****    meIOIrqStop - Error: {0}    ****\n\n", iResult);

                            Console.Write("Press any key to terminate\n\n");
                            Console.ReadKey(true);

                            meIDS.meClose(IDS_CLOSE_DEFAULT);

                            return;
                        }

                        Console.Write("Stopped monitoring interrupts\n\n");

                        Console.Write("Press any key to continue or ESC to exit\n\n");

                        // ESC leaves the session loop; any other key begins another selection.
                        ConsoleKeyInfo sConsoleKeyInfo = Console.ReadKey(true);

                        if (sConsoleKeyInfo.Key == ConsoleKey.Escape)
                        {
                            Console.Write("\n\n");

                            break;
                        }
                    }

                    // Reached after an empty-line answer at a prompt or ESC after a session.
                    meIDS.meClose(IDS_CLOSE_DEFAULT);

                    Console.Write("Program completed successfully - Press any key to terminate\n\n");

                    Console.ReadKey(true);
                }
            }
        }

        /// <summary>
        /// IRQ callback function which gets called if an IRQ is detected
        /// </summary>
        /// <param name="iDevice">Index the device which detected the interrupt</param>
        /// <param name="iSubdevice">Sub-device index</param>
        /// <param name="iChannel">Channel index of the channel which caused the interrupt</param>
        /// <param name="iIrqCount">Number of interrupts detected</param>
        /// <param name="iValue">Value reported with the interrupt</param>
        /// <param name="pContext">Pointer to context data</param>
        /// <param name="iErrorCode">Error code</param>
        /// <returns>Always 0</returns>
        static int IrqCallback(int iDevice, int iSubdevice, int iChannel, int iIrqCount, int iValue, IntPtr pContext, int iErrorCode)
        {
            // A nonzero error code is reported in place of the count and value.
            if (iErrorCode == meIDS.ME_ERRNO_SUCCESS)
            {
                Console.Write("Interrupt: IRQ Count: {0}  Value: {1}\n", iIrqCount, iValue);
            }
            else
            {
                Console.Write("****    IrqCallback - Error: {0}    ****\n\n", iErrorCode);
            }

            return 0;
        }
    }
}
