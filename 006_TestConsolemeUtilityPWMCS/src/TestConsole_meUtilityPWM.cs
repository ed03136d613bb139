/*
 * Finds plugged-in devices that have three 8254 counter sub-devices, then lets the user start and
 * stop pulse-width modulation on one of them from the console. Main scans the devices twice. The
 * first pass only counts the qualifying devices so the SPWMDevice array can be sized. The second
 * pass fills each record with the device index and its three sub-device indices. A menu loop then
 * asks for a device, a reference clock, a pre-scaler, a duty cycle and start flags, shows the
 * meUtilityPWMStart call, runs it, and calls meUtilityPWMStop after a key press.
 */
using System;
using meIDS_CS;

namespace TestConsole_meUtilityPWM_CS
{
    class TestConsole_meUtilityPWM
    {
        // Plug state reported for a device that is present in the system
        private const int PLUGGED_IN = 0x1B0001;

        // Sub-device subtype of an 8254 counter
        private const int SUBTYPE_CTR_8254 = 0x190003;

        /// <summary>
        /// Holds one qualifying device: its index for the meIDS calls, and the indices of its
        /// counter sub-devices in the order the scan found them.
        /// </summary>
        struct SPWMDevice
        {
            public int m_iDeviceIndex;
            /// <summary>
            /// Counts up from 0 during the second scan and also gives the next free slot in
            /// m_arrCounterSubdevices. It stays at 3 or below because the scan stops at the third
            /// match.
            /// </summary>
            public int m_iNumberOfCounterSubdevices;
            public int[] m_arrCounterSubdevices;
        }

        static void Main(string[] args)
        {
            int iLocalDevices;
            int iDevices;
            int iSubdevices;
            int iNumberOfSubdevices;
            int iErrorCode;
            int iSubdevice;
            int iVendorId;
            int iDeviceId;
            int iSerialNo;
            int iBusType;
            int iBusNo;
            int iDevNo;
            int iFuncNo;
            int iPlugged;
            int iDevice;
            SPWMDevice[] arrPWMDevice;
            int iPWMDevice;
            string sInput;
            bool bCanceled;
            int iRef;
            string sRef;
            int iSelectedDevice;
            int iChoice;
            int iPrescaler;
            int iDutyCycle;
            int iFlags;
            string sFlags;

            // The shared prolog returns the number of local devices. Zero or a negative value ends
            // the program at once, before any query here.
            iLocalDevices = meIDSTools.TestConsoleGeneric.TestConsoleMEIDSProlog();
            if (iLocalDevices <= 0)
            {
                return;
            }

            iDevices          = 0;
            iErrorCode        = 0;

            // Count the number of devices the installed board-drivers can handle
            for (iDevice = 0; iDevice < iLocalDevices; iDevice += 1)
            {
                // Only iPlugged is read from this query. The returned error code is overwritten by
                // the next call without being checked.
                iErrorCode = meIDS.meQueryInfoDevice(iDevice, out iVendorId, out iDeviceId, out iSerialNo, out iBusType, out iBusNo, out iDevNo, out iFuncNo, out iPlugged);

                // Check if device is plugged in
                if (iPlugged == PLUGGED_IN)
                {
                    iSubdevices = 0;
                    iSubdevice = 0;

                    // Sets the upper bound for the search below. The search stops once the next
                    // start index would reach this total.
                    iErrorCode = meIDS.meQueryNumberSubdevices(iDevice, out iNumberOfSubdevices);

                    // The search resumes from iSubdevice each time. For example, if a counter is
                    // found at index 2, the next search starts at 3. A device counts only once
                    // three matches are found before the search fails or runs past the last
                    // sub-device.
                    for (;  ;)
                    {
                        // Search for all three 8254 counter sub-devices of the device
                        iErrorCode = meIDS.meQuerySubdeviceByType(iDevice, iSubdevice, meIDS.ME_TYPE_CTR, SUBTYPE_CTR_8254, out iSubdevice);
                        // Any error from the search ends the scan of this device without counting
                        // it.
                        if (iErrorCode != meIDS.ME_ERRNO_SUCCESS)
                        {
                            break;
                        }

                        // In this pass iSubdevices counts matches, not sub-devices. The device is
                        // counted when the third match is found.
                        if ((++iSubdevices) >= 3)
                        {
                            iDevices += 1;

                            break;
                        }

                        // Moves the start index one past the match so the same sub-device is not
                        // returned again. For example, with 4 sub-devices and a match at index 3,
                        // the next start would be 4, so the scan stops.
                        if ((++iSubdevice) >= iNumberOfSubdevices)
                        {
                            break;
                        }
                    }
                }
            }

            // meClose is called on this early exit as well as on the normal exit at the end.
            if (iDevices == 0)
            {
                System.Console.Write("****    No device for PWM found in system    ****\n\n", iErrorCode);

                System.Console.Write("Press any key to terminate\n\n");
                System.Console.ReadKey(true);

                iErrorCode = meIDS.meClose(meIDS.ME_CLOSE_NO_FLAGS);

                return;
            }

            // Allocate and initialize device structures
            arrPWMDevice = new SPWMDevice[iDevices];

            // Each record gets its three-slot array up front, because the second scan writes into
            // these slots by index.
            for (iPWMDevice = 0; iPWMDevice < iDevices; iPWMDevice += 1)
            {
                arrPWMDevice[iPWMDevice].m_arrCounterSubdevices = new int[3];
            }

            // Find devices, which can perform PWM
            iDevices   = 0;

            // iDevices is reset and now counts the filled records. The length check stops the scan
            // once every slot is filled, so the writes below stay inside the array.
            for (iDevice = 0; (iDevice < iLocalDevices) && (iDevices < arrPWMDevice.Length); iDevice += 1)
            {
                iErrorCode = meIDS.meQueryInfoDevice(iDevice, out iVendorId, out iDeviceId, out iSerialNo, out iBusType, out iBusNo, out iDevNo, out iFuncNo, out iPlugged);

                // Check if device is plugged in
                if (iPlugged == PLUGGED_IN)
                {
                    // The current slot is written for every plugged device, whether it qualifies
                    // or not. If a device has fewer than three counters, iDevices is not advanced,
                    // and the next plugged device overwrites the slot and resets its count to 0.
                    arrPWMDevice[iDevices].m_iDeviceIndex               = iDevice;
                    arrPWMDevice[iDevices].m_iNumberOfCounterSubdevices = 0;

                    iSubdevice = 0;

                    // Here iSubdevices holds the sub-device total, unlike the first pass, where it
                    // counted matches.
                    iErrorCode = meIDS.meQueryNumberSubdevices(iDevice, out iSubdevices);

                    for (;  ;)
                    {
                        // Search for all three 8254 counter sub-devices of the device
                        iErrorCode = meIDS.meQuerySubdeviceByType(iDevice, iSubdevice, meIDS.ME_TYPE_CTR, SUBTYPE_CTR_8254, out iSubdevice);
                        if (iErrorCode != meIDS.ME_ERRNO_SUCCESS)
                        {
                            // Search for counter sub-device failed, or not all counter sub-devices exist
                            break;
                        }

                        // The match count doubles as the slot index, so the first, second and
                        // third matches land in slots 0, 1 and 2.
                        arrPWMDevice[iDevices].m_arrCounterSubdevices[arrPWMDevice[iDevices].m_iNumberOfCounterSubdevices] = iSubdevice;

                        // The third match claims the slot by advancing iDevices. Any further
                        // counters on the same device are not examined.
                        if ((++arrPWMDevice[iDevices].m_iNumberOfCounterSubdevices) >= 3)
                        {
                            iDevices += 1;

                            // All counter sub-devices found
                            break;
                        }

                        if ((++iSubdevice) >= iSubdevices)
                        {
                            // No more sub-devices on device
                            break;
                        }
                    }
                }
            }

            // iDevices now holds the second scan's count, which bounds every later listing and
            // choice. Records past it are never read.
            System.Console.Write("{0} devices found for PWM:\n\n", iDevices);

            for (iPWMDevice = 0; iPWMDevice < iDevices; iPWMDevice += 1)
            {
                System.Console.Write("{0:D}.   On Device: {1:D}, sub-devices {2:D}, {3:D} and {4:D} are 8254 counter sub-devices\n", iPWMDevice + 1, arrPWMDevice[iPWMDevice].m_iDeviceIndex, arrPWMDevice[iPWMDevice].m_arrCounterSubdevices[0], arrPWMDevice[iPWMDevice].m_arrCounterSubdevices[1], arrPWMDevice[iPWMDevice].m_arrCounterSubdevices[2]);
            }

            System.Console.Write("\n\nPress any key to continue\n\n");
            System.Console.ReadKey(true);

            for (;  ;)
            {
                // Each pass of this outer loop runs one full start/stop cycle. Every inner prompt
                // loop repeats until it gets valid input, and an empty line sets bCanceled, which
                // the check after each loop turns into leaving this outer loop.
                iSelectedDevice = 0;
                bCanceled       = false;

                for (;  ;)
                {
                    System.Console.Write("Choose a device and sub-devices for PWM:\n\n");

                    for (iPWMDevice = 0; iPWMDevice < iDevices; iPWMDevice += 1)
                    {
                        System.Console.Write("{0:D}.   Device: {1:D}, sub-devices {2:D}, {3:D} and {4:D}\n", iPWMDevice + 1, arrPWMDevice[iPWMDevice].m_iDeviceIndex, arrPWMDevice[iPWMDevice].m_arrCounterSubdevices[0], arrPWMDevice[iPWMDevice].m_arrCounterSubdevices[1], arrPWMDevice[iPWMDevice].m_arrCounterSubdevices[2]);
                    }

                    System.Console.Write("\nYour choice (1 - {0:D}) (RETURN to terminate): ", iDevices);

                    sInput = Console.ReadLine();
                    System.Console.Write("\n\n");
                    // An empty line ends the whole session, not just this prompt.
                    if (sInput.Length == 0)
                    {
                        bCanceled = true;

                        break;
                    }

                    // TryParse writes 0 on failure, so text such as "abc" falls outside 1 to
                    // iDevices and the menu is shown again. A valid entry such as 2 becomes the
                    // zero-based index 1.
                    int.TryParse(sInput, out iSelectedDevice);

                    if ((iSelectedDevice >= 1) && (iSelectedDevice <= iDevices))
                    {
                        iSelectedDevice -= 1;

                        break;
                    }
                }

                if (bCanceled == true)
                {
                    break;
                }

                // These starting values are always replaced before use, because the prompt loop
                // only exits with a choice of 1 to 4 or with a cancel.
                iRef    = 0;
                sRef    = "";
                iChoice = 0;

                for (;  ;)
                {
                    System.Console.Write("Choose a value for 'iRef':\n\n");
                    System.Console.Write("1.   ME_REF_CTR_EXTERNAL\n2.   ME_REF_CTR_INTERNAL_1MHZ\n3.   ME_REF_CTR_INTERNAL_10MHZ\n4.   ME_REF_CTR_PREVIOUS\n");
                    System.Console.Write("\nYour choice (1 - 4) (RETURN to terminate): ");

                    sInput = Console.ReadLine();
                    System.Console.Write("\n\n");
                    if (sInput.Length == 0)
                    {
                        bCanceled = true;

                        break;
                    }

                    int.TryParse(sInput, out iChoice);

                    if ((iChoice >= 1) && (iChoice <= 4))
                    {
                        break;
                    }
                }

                if (bCanceled == true)
                {
                    break;
                }

                // Maps the menu number to the library constant passed to meUtilityPWMStart, and to
                // its name, which is used only in the printed preview.
                switch (iChoice)
                {
                    case 1:
                    {
                        iRef = meIDS.ME_REF_CTR_EXTERNAL;
                        sRef = "ME_REF_CTR_EXTERNAL";

                        break;
                    }

                    case 2:
                    {
                        iRef = meIDS.ME_REF_CTR_INTERNAL_1MHZ;
                        sRef = "ME_REF_CTR_INTERNAL_1MHZ";

                        break;
                    }

                    case 3:
                    {
                        iRef = meIDS.ME_REF_CTR_INTERNAL_10MHZ;
                        sRef = "ME_REF_CTR_INTERNAL_10MHZ";

                        break;
                    }

                    case 4:
                    {
                        iRef = meIDS.ME_REF_CTR_PREVIOUS;
                        sRef = "ME_REF_CTR_PREVIOUS";

                        break;
                    }
                }

                iPrescaler = 1;

                for (;  ;)
                {
                    System.Console.Write("Please enter a pre-scaler between 1 and 65534 (RETURN to terminate): ");
                    sInput = Console.ReadLine();
                    System.Console.Write("\n\n");
                    if (sInput.Length == 0)
                    {
                        bCanceled = true;

                        break;
                    }

                    // Accepts 1 to 65534 inclusive. A non-number parses as 0 and the prompt
                    // repeats.
                    int.TryParse(sInput, out iPrescaler);

                    if ((iPrescaler >= 1) && (iPrescaler <= 65534))
                    {
                        break;
                    }
                }

                if (bCanceled == true)
                {
                    break;
                }

                iDutyCycle = 1;

                for (;  ;)
                {
                    System.Console.Write("Please enter a duty cycle between 1% and 99% (RETURN to terminate): ");
                    sInput = Console.ReadLine();
                    System.Console.Write("\n\n");
                    if (sInput.Length == 0)
                    {
                        bCanceled = true;

                        break;
                    }

                    // The duty cycle is a whole percent. 0, 100 and non-numbers are rejected, so
                    // the value passed on is always 1 to 99.
                    int.TryParse(sInput, out iDutyCycle);

                    if ((iDutyCycle >= 1) && (iDutyCycle <= 99))
                    {
                        break;
                    }
                }

                if (bCanceled == true)
                {
                    break;
                }

                iFlags   = 0;
                sFlags   = "";
                iChoice  = 0;

                for (;  ;)
                {
                    System.Console.Write("Choose a value for 'iREF':\n\n");
                    System.Console.Write("1.   ME_PWM_START_NO_FLAGS\n2.   ME_PWM_START_CONNECT_INTERNAL\n");
                    System.Console.Write("\nYour choice (1 - 2) (RETURN to terminate): ");

                    sInput = Console.ReadLine();
                    System.Console.Write("\n\n");
                    if (sInput.Length == 0)
                    {
                        bCanceled = true;

                        break;
                    }

                    int.TryParse(sInput, out iChoice);

                    if ((iChoice >= 1) && (iChoice <= 2))
                    {
                        break;
                    }
                }

                if (bCanceled == true)
                {
                    break;
                }

                // The prompt loop only exits here with 1 or 2, so any value other than 1 selects
                // ME_PWM_START_CONNECT_INTERNAL.
                if (iChoice == 1)
                {
                    iFlags = meIDS.ME_PWM_START_NO_FLAGS;
                    sFlags = "ME_PWM_START_NO_FLAGS";
                }
                else
                {
                    iFlags = meIDS.ME_PWM_START_CONNECT_INTERNAL;
                    sFlags = "ME_PWM_START_CONNECT_INTERNAL";
                }

                // Previews the exact arguments of the coming call, showing the reference and flags
                // by name rather than by value.
                System.Console.Write("Press RETURN to terminate or any other key to call:\n\n    meUtilityPWMStart( {0:D}      (iDevice)\n                       {1:D}      (iSubdevice1)\n                       {2:D}      (iSubdevice2)\n                       {3:D}      (iSubdevice3)\n                       {4}        (iRef)\n                       {5:D}      (iPrescaler)\n                       {6:D}      (iDutyCycle)\n                       {7}   );   (iFlag)\n", arrPWMDevice[iSelectedDevice].m_iDeviceIndex, arrPWMDevice[iSelectedDevice].m_arrCounterSubdevices[0], arrPWMDevice[iSelectedDevice].m_arrCounterSubdevices[1], arrPWMDevice[iSelectedDevice].m_arrCounterSubdevices[2], sRef, iPrescaler, iDutyCycle, sFlags);
                // RETURN ends the program; any other key continues to the start call.
                if (System.Console.ReadKey(true).Key == ConsoleKey.Enter)
                {
                    break;
                }

                // The chosen device's three counter sub-devices are passed in the order the scan
                // found them.
                iErrorCode = meIDS.meUtilityPWMStart(arrPWMDevice[iSelectedDevice].m_iDeviceIndex, arrPWMDevice[iSelectedDevice].m_arrCounterSubdevices[0], arrPWMDevice[iSelectedDevice].m_arrCounterSubdevices[1], arrPWMDevice[iSelectedDevice].m_arrCounterSubdevices[2], iRef, iPrescaler, iDutyCycle, iFlags);
                // On failure the stop call is skipped, and after a key press the loop returns to
                // device selection.
                if (iErrorCode != meIDS.ME_ERRNO_SUCCESS)
                {
                    System.Console.Write("\n\n****    meUtilityPWMStart - Error: {0:D}    ****\n\n", iErrorCode);

                    System.Console.Write("Press any key to continue\n");
                    System.Console.ReadKey(true);
                }
                else
                { 
                    System.Console.Write("\n\nPWM Started!\n\nPress any key to call:\n\n    meUtilityPWMStop( {0:D}      (iDevice)\n                      {1:D}      (iSubdevice1)\n", arrPWMDevice[iSelectedDevice].m_iDeviceIndex, arrPWMDevice[iSelectedDevice].m_arrCounterSubdevices[0]);
                    System.Console.ReadKey(true);

                    // Stop takes only the device and the first counter sub-device. "PWM Stopped!"
                    // is printed only when it succeeds.
                    iErrorCode = meIDS.meUtilityPWMStop(arrPWMDevice[iSelectedDevice].m_iDeviceIndex, arrPWMDevice[iSelectedDevice].m_arrCounterSubdevices[0]);

                    if (iErrorCode != meIDS.ME_ERRNO_SUCCESS)
                    {
                        System.Console.Write("\n\n****    meUtilityPWMStop - Error: {0:D}    ****\n\n", iErrorCode);
                    }
                    else
                    {
                        System.Console.Write("\n\nPWM Stopped!\n\n");
                    }
                }
            }

            // Reached only through a cancel at one of the prompts or RETURN at the call preview.
            // The device list is not scanned again during the session.
            iErrorCode = meIDS.meClose(meIDS.ME_CLOSE_NO_FLAGS);

            System.Console.Write("Program completed successfully - Press any key to terminate\n\n");
            System.Console.ReadKey(true);
        }
    }
}
