/*
 * Finds the output sub-devices of one fixed type and subtype on plugged devices, lets the user
 * pick one along with a channel and a range, and writes each typed physical value to it as a
 * single digital output. Main takes the device count from TestConsoleGeneric's prolog. It then
 * scans the devices twice with the same filter: once to count the matches and size the array, and
 * once to fill SAOSubddevice records with channel counts and up to MAX_RANGES SAORange limits. A
 * session loop prompts for the selections, configures the channel, and converts and writes each
 * value. Every driver error prints the code, waits for a key and calls meClose before returning.
 */
using System;
using meIDS_CS;
using meIDSTools;
namespace TestConsole_meIOSingleWriteAnalog_CS
{
    class TestConsole_meIOSingleWriteAnalog
    {
        /// <summary>
        /// Limits of one range as copied from meQueryRangeInfo: a unit code, the physical minimum
        /// and maximum, and the largest digital code.
        /// </summary>
        public class SAORange
        {
            public int m_iUnit;
            public double m_dPhysicalMin;
            public double m_dPhysicalMax;
            public int m_iDigitalMax;
        }
        /// <summary>
        /// Record for one matching sub-device: its driver device and sub-device indices, its
        /// channel count, and how many leading m_arrRanges slots are filled.
        /// </summary>
        public class SAOSubddevice
        {
            public int m_iDeviceIndex;
            public int m_iSubdeviceIndex;
            public int m_iNumberOfChannels;
            public int m_iNumberOfRanges;
            public SAORange[] m_arrRanges;
            public SAOSubddevice()
            {
                // Every record gets MAX_RANGES slots, which are null until the second scan fills
                // the first m_iNumberOfRanges of them. The menus read no slot past that count.
                m_arrRanges = new SAORange[MAX_RANGES];
            }
        }
        /// <summary>
        /// Cap on stored ranges per sub-device. A sub-device that reports 20 ranges keeps and
        /// offers only its first 16.
        /// </summary>
        private const int MAX_RANGES = 16;
        static void Main(string[] args)
        {
            int iNumDevs, i, j, k;
            int iVendorId, iDeviceId, iSerialNo, iBusType;
            int iBusNo, iDevNo, iFuncNo, iPlugged;
            int iReturnCode, iNumberOfSubDevices, iNumberOfChannels;
            int iNumberOfRanges, iUnit, iDigitalMax;
            int iChannel, iRange;
            int iNumberOfAnalogOutSubdev, iContinue;
            double dPhysicalMin, dPhysicalMax, dOutputPhysical;
            int iOutputDigital;
            string rs;
            SAOSubddevice[] arrSAOSubddev;
            meIDS.meIOSingle_t[] arrIOSingle;

            // The prolog's return value is used as the device count. Zero or a negative value ends
            // the program here, before meClose is ever called.
            iNumDevs = TestConsoleGeneric.TestConsoleMEIDSProlog();
            if (iNumDevs <= 0)
            {
                return;
            }
            //	Count the number of AO sub-devices in the system
            iNumberOfAnalogOutSubdev = 0;
            iReturnCode = 0;
            for (i = 0; i < iNumDevs; i++)
            {
                // Of this query's outputs, this pass uses only iPlugged. The other values are
                // discarded.
                iReturnCode = meIDS.meQueryInfoDevice(i, out iVendorId, out iDeviceId, out iSerialNo, out iBusType, out iBusNo, out iDevNo, out iFuncNo, out iPlugged);
                // Only devices that report the plugged-in state are searched for output
                // sub-devices; all others are skipped.
                if (iPlugged != 1769473)
                {
                    continue;
                }
                // The sub-device count bounds the search on this device. j is the index the type
                // search starts from.
                for (j = 0, iReturnCode = meIDS.meQueryNumberSubdevices(i, out iNumberOfSubDevices); ; )
                {
                    // The type search starts at j and writes the index of the match back into j,
                    // so ++j resumes just past it. For example, with matches at 1 and 4, j becomes
                    // 1, then 2, then 4, then 5, and the search goes on from 5. It stops at a
                    // non-zero return or once j reaches the sub-device count.
                    if (0 != (iReturnCode = meIDS.meQuerySubdeviceByType(i, j, 1572865, 1638404, out j)))
                    {
                        break;
                    }
                    iNumberOfAnalogOutSubdev++;
                    if (++j >= iNumberOfSubDevices)
                    {
                        break;
                    }
                }
            }
            // A count of zero means no plugged device had a sub-device of the searched type.
            if (0 == iNumberOfAnalogOutSubdev)
            {
                Console.Write("****    No AO sub-devices found in system    ****\n\n", iReturnCode);
                Console.Write("Press any key to terminate\n\n");
                Console.ReadKey(true);
                // Once devices were found, each early exit closes the library before returning.
                meIDS.meClose(0);
                return;
            }

            //	Collect AO sub-devices: device-number, sub-device number, quantity of channels, quantity of ranges for each AO channel + max digit
            arrSAOSubddev = new SAOSubddevice[iNumberOfAnalogOutSubdev];
            // The second scan repeats the first scan's filter and search exactly and reuses
            // iNumberOfAnalogOutSubdev as the write index. The index therefore ends equal to the
            // count and fills each array slot. If the two passes ever differ, the index and the
            // array length no longer agree.
            for (iNumberOfAnalogOutSubdev = 0, i = 0; i < iNumDevs; i++)
            {
                iReturnCode = meIDS.meQueryInfoDevice(i, out iVendorId, out iDeviceId, out iSerialNo, out iBusType, out iBusNo, out iDevNo, out iFuncNo, out iPlugged);
                if (iPlugged != 1769473)
                {
                    continue;
                }
                for (j = 0, iReturnCode = meIDS.meQueryNumberSubdevices(i, out iNumberOfSubDevices); ; )
                {
                    if (0 != (iReturnCode = meIDS.meQuerySubdeviceByType(i, j, 1572865, 1638404, out j)))
                    {
                        break;
                    }

                    // The record stores the driver's own indices, i and the matched j. These are
                    // passed back unchanged to later driver calls.
                    arrSAOSubddev[iNumberOfAnalogOutSubdev] = new SAOSubddevice();
                    arrSAOSubddev[iNumberOfAnalogOutSubdev].m_iDeviceIndex = i;
                    arrSAOSubddev[iNumberOfAnalogOutSubdev].m_iSubdeviceIndex = j;

                    // Any failure while collecting a record ends the whole program, not just this
                    // sub-device.
                    iReturnCode = meIDS.meQueryNumberChannels(i, j, out iNumberOfChannels);
                    if (0 != iReturnCode)
                    {
                        Console.Write("****    meQueryNumberChannels - Error: {0}    ****\n\n", iReturnCode);
                        Console.Write("Press any key to terminate\n\n");
                        Console.ReadKey(true);
                        meIDS.meClose(0);
                        return;
                    }
                    arrSAOSubddev[iNumberOfAnalogOutSubdev].m_iNumberOfChannels = iNumberOfChannels;

                    // Ranges are counted for the fixed unit code passed here, and the result is
                    // clamped below.
                    iReturnCode = meIDS.meQueryNumberRanges(i, j, 1507331, out iNumberOfRanges);
                    if (0 != iReturnCode)
                    {
                        Console.Write("****    meQueryNumberRanges - Error: {0}    ****\n\n", iReturnCode);
                        Console.Write("Press any key to terminate\n\n");
                        Console.ReadKey(true);
                        meIDS.meClose(0);
                        return;
                    }
                    // The clamp keeps k within the MAX_RANGES slots that the constructor
                    // allocated.
                    if (iNumberOfRanges > MAX_RANGES)
                    {
                        iNumberOfRanges = MAX_RANGES;
                    }
                    arrSAOSubddev[iNumberOfAnalogOutSubdev].m_iNumberOfRanges = iNumberOfRanges;

                    for (k = 0; k < iNumberOfRanges; k++)
                    {

                        // k is the range index within this sub-device. Each range's limits go into
                        // a fresh SAORange in slot k.
                        iReturnCode = meIDS.meQueryRangeInfo(i, j, k, out iUnit, out dPhysicalMin, out dPhysicalMax, out iDigitalMax);
                        if (iReturnCode != 0)
                        {
                            Console.Write("****    meQueryRangeInfo - Error: {0}    ****\n\n", iReturnCode);
                            Console.Write("Press any key to terminate\n\n");
                            Console.ReadKey(true);
                            meIDS.meClose(0);
                            return;
                        }

                        arrSAOSubddev[iNumberOfAnalogOutSubdev].m_arrRanges[k] = new SAORange();
                        arrSAOSubddev[iNumberOfAnalogOutSubdev].m_arrRanges[k].m_iUnit = iUnit;
                        arrSAOSubddev[iNumberOfAnalogOutSubdev].m_arrRanges[k].m_dPhysicalMin = dPhysicalMin;
                        arrSAOSubddev[iNumberOfAnalogOutSubdev].m_arrRanges[k].m_dPhysicalMax = dPhysicalMax;
                        arrSAOSubddev[iNumberOfAnalogOutSubdev].m_arrRanges[k].m_iDigitalMax = iDigitalMax;
                    }

                    // The write index advances only after the record is complete. The search start
                    // then moves past the match, as in the first scan.
                    iNumberOfAnalogOutSubdev++;
                    if (++j >= iNumberOfSubDevices)
                    {
                        break;
                    }
                }
            }

            //	List all sub-devices
            Console.Write("{0} AO sub-devices found in System\n\n", iNumberOfAnalogOutSubdev);
            for (i = 0; i < iNumberOfAnalogOutSubdev; i++)
            {
                // Entries are numbered from 1 for the menu. The device and sub-device values shown
                // are the driver's indices.
                Console.Write("{0}.   Device: {1}  Sub-device: {2}  Channels: {3}  Ranges: {4}\n", i + 1, arrSAOSubddev[i].m_iDeviceIndex, arrSAOSubddev[i].m_iSubdeviceIndex, arrSAOSubddev[i].m_iNumberOfChannels, arrSAOSubddev[i].m_iNumberOfRanges);
            }
            Console.Write("Press any key to continue\n");
            Console.ReadKey(true);
            Console.Write("\n\n");

            // Outer session loop: each pass picks a sub-device, a channel and a range, then writes
            // values until an empty line. Only an empty line at a selection prompt ends the
            // program, or one at the value prompt when there is nothing to select.
            for (iContinue = 0; 0 == iContinue; )
            {
                //	Let user choose from subdevices; selected device-number, sub-device number, quantity of channels, quantity of ranges for each AO channel + max.digit is stored in arrSAOSubddev[sel] 
                if (iNumberOfAnalogOutSubdev > 1)
                {
                    // The prompt repeats until it gets a valid choice or an empty line.
                    for (; ; )
                    {
                        Console.Write("Choose Subdevice:\n\n");
                        for (i = 0; i < iNumberOfAnalogOutSubdev; i++)
                        {
                            Console.Write("{0}.   Device: {1}  Sub-device: {2}  Channels: {3}  Ranges: {4}\n", i + 1, arrSAOSubddev[i].m_iDeviceIndex, arrSAOSubddev[i].m_iSubdeviceIndex, arrSAOSubddev[i].m_iNumberOfChannels, arrSAOSubddev[i].m_iNumberOfRanges);
                        }
                        Console.Write("\nYour choice (1 - {0}) (RETURN to terminate): ", iNumberOfAnalogOutSubdev);
                        rs = Console.ReadLine();
                        Console.Write("\n\n");
                        // The inner break only leaves this prompt loop, so the iContinue check
                        // after it must also break the session loop.
                        if (rs.Length == 0)
                        {
                            iContinue = 1;
                            break;
                        }
                        // Non-numeric input and out-of-range numbers just repeat the prompt.
                        if (int.TryParse(rs, out i) && i >= 1 && i <= iNumberOfAnalogOutSubdev)
                        {
                            break;
                        }
                    }
                    if (0 != iContinue)
                    {
                        break;
                    }
                    // Menu choices are 1-based, so entering 2 selects arrSAOSubddev[1].
                    i--;
                }
                else
                {
                    // With a single sub-device, index 0 is used without a prompt.
                    i = 0;
                }

                //	Let user choose a channel
                iChannel = 0;
                // The channel prompt appears only when there is more than one channel. Otherwise
                // channel 0 is used.
                if (arrSAOSubddev[i].m_iNumberOfChannels > 1)
                {
                    for (; ; )
                    {
                        Console.Write("Channel number (0 - {0}) (RETURN to terminate): ", arrSAOSubddev[i].m_iNumberOfChannels - 1);
                        rs = Console.ReadLine();
                        Console.Write("\n\n");
                        if (rs.Length == 0)
                        {
                            iContinue = 1;
                            break;
                        }
                        // Channels are entered 0-based and used as given, unlike the sub-device
                        // and range choices. With 4 channels, the values 0 to 3 are accepted.
                        if (int.TryParse(rs, out iChannel) && iChannel >= 0 && iChannel < arrSAOSubddev[i].m_iNumberOfChannels)
                        {
                            break;
                        }
                    }
                    if (0 != iContinue)
                    {
                        break;
                    }
                }
                else
                {
                    iChannel = 0;
                }

                //	Let user choose a range
                iRange = 0;
                if (arrSAOSubddev[i].m_iNumberOfRanges > 1)
                {
                    for (; ; )
                    {
                        Console.Write("Choose Range:\n\n");
                        // iRange serves as the listing counter before the parse overwrites it with
                        // the user's choice.
                        for (iRange = 0; iRange < arrSAOSubddev[i].m_iNumberOfRanges; iRange++)
                        {
                            // A range is labelled Volt only when its unit equals the code compared
                            // here. Every other unit code is labelled Ampere.
                            Console.Write("{0}.   {1:F2} - {2:F2} {3}\n", iRange + 1, arrSAOSubddev[i].m_arrRanges[iRange].m_dPhysicalMin, arrSAOSubddev[i].m_arrRanges[iRange].m_dPhysicalMax, arrSAOSubddev[i].m_arrRanges[iRange].m_iUnit == 1507329 ? "  Volt" : "Ampere");
                        }
                        Console.Write("\nYour choice (1 - {0}) (RETURN to terminate): ", arrSAOSubddev[i].m_iNumberOfRanges);
                        rs = Console.ReadLine();
                        Console.Write("\n\n");
                        if (rs.Length == 0)
                        {
                            iContinue = 1;
                            break;
                        }
                        if (int.TryParse(rs, out iRange) && iRange >= 1 && iRange <= arrSAOSubddev[i].m_iNumberOfRanges)
                        {
                            break;
                        }
                    }
                    if (0 != iContinue)
                    {
                        break;
                    }
                    // Converts the 1-based menu choice to the range index that the driver calls
                    // expect. For example, choice 1 becomes range 0.
                    iRange--;
                }
                else
                {
                    iRange = 0;
                }

                //	Configuration of selected subdevice for output
                iReturnCode = meIDS.meIOSingleConfig(arrSAOSubddev[i].m_iDeviceIndex, arrSAOSubddev[i].m_iSubdeviceIndex, iChannel, iRange, 393217, 458753, 524289, 0, 0);
                if (0 != iReturnCode)
                {
                    Console.Write("****    meIOSingleConfig - Error: {0}    ****\n\n", iReturnCode);
                    Console.Write("Press any key to terminate\n\n");
                    Console.ReadKey(true);
                    meIDS.meClose(0);
                    return;
                }
                // The limits and the digital maximum are read again from the driver for the chosen
                // range. They serve both the prompt and the conversion below.
                iReturnCode = meIDS.meQueryRangeInfo(arrSAOSubddev[i].m_iDeviceIndex, arrSAOSubddev[i].m_iSubdeviceIndex, iRange, out iUnit, out dPhysicalMin, out dPhysicalMax, out iDigitalMax);
                if (0 != iReturnCode)
                {
                    Console.Write("****    meQueryRangeInfo - Error: {0}    ****\n\n", iReturnCode);
                    Console.Write("Press any key to terminate\n\n");
                    Console.ReadKey(true);
                    meIDS.meClose(0);
                    return;
                }

                // Values keep going to the same channel until an empty line.
                for (; ; )
                {
                    //	Get Output Voltage value
                    Console.Write("Output value V ( {0:F2}  - {1:F2} ) (RETURN to terminate): ", dPhysicalMin, dPhysicalMax);
                    rs = Console.ReadLine();
                    Console.Write("\n\n");
                    if (rs.Length == 0)
                    {
                        // An empty line leaves only the value loop; control returns to sub-device
                        // selection, or ends the program when there is nothing to select.
                        iContinue = (iNumberOfAnalogOutSubdev > 1 || arrSAOSubddev[i].m_iNumberOfChannels > 1 || arrSAOSubddev[i].m_iNumberOfRanges > 1) ? 0 : 1;
                        break;
                    }
                    // Values that are not numbers or lie outside the range are ignored without a
                    // message and the prompt repeats, so the converter only sees values within the
                    // range's limits.
                    if (double.TryParse(rs, out dOutputPhysical) && dOutputPhysical >= dPhysicalMin && dPhysicalMax >= dOutputPhysical)
                    {
                        // Converts the accepted value to a digital code using the range's minimum,
                        // maximum and digital maximum. The result is what gets written.
                        iReturnCode = meIDS.meUtilityPhysicalToDigital(dPhysicalMin, dPhysicalMax, iDigitalMax, dOutputPhysical, out iOutputDigital);
                        if (0 != iReturnCode)
                        {
                            Console.Write("****    meUtilityPhysicalToDigital - Error: {0}    ****\n\n", iReturnCode);
                            Console.Write("Press any key to terminate\n\n");
                            Console.ReadKey(true);
                            meIDS.meClose(0);
                            return;
                        }

                        //	Convert physical voltage value into digital value and write it into specified digital output value
                        arrIOSingle = new meIDS.meIOSingle_t[1];
                        // A one-element request array carries the write. Passing its first element
                        // by ref with a count of 1 submits just this request.
                        arrIOSingle[0].iDevice = arrSAOSubddev[i].m_iDeviceIndex;
                        arrIOSingle[0].iSubdevice = arrSAOSubddev[i].m_iSubdeviceIndex;
                        arrIOSingle[0].iChannel = iChannel;
                        arrIOSingle[0].iDir = 983042;
                        arrIOSingle[0].iValue = iOutputDigital;
                        arrIOSingle[0].iTimeOut = 0;
                        arrIOSingle[0].iFlags = 0;
                        // The zero timeout and flags are passed as given. Any non-zero return ends
                        // the program like the other errors.
                        iReturnCode = meIDS.meIOSingle(ref arrIOSingle[0], 1, 0);
                        if (0 != iReturnCode)
                        {
                            Console.Write("****    meIOSingle - Error: {0}    ****\n\n", iReturnCode);
                            Console.Write("Press any key to terminate\n\n");
                            Console.ReadKey(true);

                            meIDS.meClose(0);
                            return;
                        }
                        // Shows the physical value next to the digital code that was written, then
                        // prompts for the next value.
                        Console.Write("Output {0:F2} V ( {1} ) to Device: {2}  Sub-device: {3}\n\n\n", dOutputPhysical, iOutputDigital, arrSAOSubddev[i].m_iDeviceIndex, arrSAOSubddev[i].m_iSubdeviceIndex);
                    }
                }
            }
            // Reached only when iContinue ends the session loop. This is the one exit that reports
            // success.
            meIDS.meClose(0);
            Console.Write("Program completed successfully - Press any key to terminate\n\n");
            Console.ReadKey(true);
        }
    }
}
