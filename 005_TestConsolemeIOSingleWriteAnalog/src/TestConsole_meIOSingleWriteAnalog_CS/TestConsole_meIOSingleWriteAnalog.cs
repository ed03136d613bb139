/*
 * Finds the analog-output streaming sub-devices on plugged devices, lets the user pick one, and
 * streams a 20000-sample ramp from its channel 0 at about 2 kHz. Main relies on
 * TestConsoleGeneric.TestConsoleMEIDSProlog to open the library and return the device count, then
 * scans the devices twice: once to count matching sub-devices and once to fill an array of exactly
 * that size. For the chosen sub-device it converts the frequency to ticks, configures the stream
 * with those ticks, reads range 0 for the full-scale value, writes the buffer and starts output.
 * Each SPACE then writes a ramp in the opposite direction until ESC stops the output. Failures of
 * the frequency, configuration, range, start and stop calls close the library and return, while a
 * failed first write leaves the loop and reaches the closing call at the end of Main.
 */
using System;
using meIDSTools;
using meIDS_CS;

namespace TestConsole_meIOSingleWriteAnalog_CS
{
    class TestConsole_meIOSingleWriteAnalog
    {
        /// <summary>
        /// Pairs a device index with the index of one of its AO streaming sub-devices; the array of
        /// these is the menu the user picks from.
        /// </summary>
        struct SAOStreamingSubddevice
        {
            public int m_iDeviceIndex;
            public int m_iSubdeviceIndex;
        };
        static void Main(string[] args)
        {
            int devCnt;
            int iDevIdx;
            int iSubdevCnt;
            int iSubdevIdx;
            String oInput;
            int iTmpI, iTmpI2;
            int iPlugged;
            double dRequiredFrequency;
            double dFrequency;
            int iActualFrequencyLow, iActualFrequencyHigh;
            // One-element arrays let the library calls take element 0 by ref together with a count
            // of 1.
            meIDS.meIOStreamConfig_t[] oIOStreamConfig = new meIDS.meIOStreamConfig_t[1];
            meIDS.meIOStreamTrigger_t oIOStreamTrigger = new meIDS.meIOStreamTrigger_t();
            double dPhysMin, dPhysMax;
            int iUnit, iMaxData;
            // Holds one buffer of 20000 samples; both fill loops and both writes use this same
            // length.
            int[] oAnalogData = new int[20000];
            int iDataIdx;
            int iBufferLength;
            meIDS.meIOStreamStart_t[] pioStreamStartSingle = new meIDS.meIOStreamStart_t[1];
            bool goLow = false;
            bool stop = false;
            ConsoleKeyInfo keyInfo;
            meIDS.meIOStreamStop_t[] pioStreamStopSingle = new meIDS.meIOStreamStop_t[1];

            // Returns -1 on a setup error and 0 when there are no devices; either value ends the
            // program at the check below.
            int iNumDevs = TestConsoleGeneric.TestConsoleMEIDSProlog();

            // #### No device found
            if (iNumDevs <= 0)
                return;

            devCnt = 0;
            iTmpI = 0;
            // This first pass only counts matches so the array can be sized exactly. The second
            // pass must apply the same tests in the same order, or it would write past the array's
            // end or leave slots empty.
            for (iDevIdx = 0; iDevIdx < iNumDevs; iDevIdx++)
            {
                // Only iPlugged is used, and every other output goes into the same scratch
                // variable. A device whose iPlugged is not 1769473 is skipped; the prolog prints
                // that same value as Plugged in.
                iTmpI = meIDS.meQueryInfoDevice(iDevIdx, out iTmpI2, out iTmpI2, out iTmpI2, out iTmpI2, out iTmpI2, out iTmpI2, out iTmpI2, out iPlugged);
                if (iPlugged != 1769473)
                    continue;
                iSubdevIdx = 0;
                iTmpI = meIDS.meQueryNumberSubdevices(iDevIdx, out iSubdevCnt);
                // A do-while runs one search even when the device reports zero sub-devices.
                do
                {
                    // Searches from iSubdevIdx for the next sub-device with the given type and
                    // subtype and writes its index back into iSubdevIdx, so the ++ in the loop
                    // test resumes after that match. For example, matches at 2 and 5 are found
                    // with start 0 and then start 3. Any non-success result, including no further
                    // match, ends the search for this device.
                    iTmpI = meIDS.meQuerySubdeviceByType(iDevIdx, iSubdevIdx, 1572865, 1638402, out iSubdevIdx);
                    if (iTmpI != meIDS.ME_ERRNO_SUCCESS)
                        break;
                    devCnt++;
                } while (++iSubdevIdx < iSubdevCnt);
            }
            if (devCnt == 0)
            {
                Console.Write("****    No AO-Streaming sub-devices found in system    ****\n\n", iTmpI);
                Console.Write("Press any key to terminate\n\n");
                Console.ReadKey(true);
                meIDS.meClose(0);
                return;
            }
            // devCnt is reset so it can serve as the fill index in the second pass; when the pass
            // ends it again equals the number of entries.
            SAOStreamingSubddevice[] apStreamingSubdevices = new SAOStreamingSubddevice[devCnt];
            devCnt = 0;
            for (iDevIdx = 0; iDevIdx < iNumDevs; iDevIdx++)
            {
                iTmpI = meIDS.meQueryInfoDevice(iDevIdx, out iTmpI2, out iTmpI2, out iTmpI2, out iTmpI2, out iTmpI2, out iTmpI2, out iTmpI2, out iPlugged);
                if (iPlugged != 1769473)
                    continue;
                iSubdevIdx = 0;
                iTmpI = meIDS.meQueryNumberSubdevices(iDevIdx, out iSubdevCnt);
                do
                {
                    iTmpI = meIDS.meQuerySubdeviceByType(iDevIdx, iSubdevIdx, 1572865, 1638402, out iSubdevIdx);
                    if (iTmpI != meIDS.ME_ERRNO_SUCCESS)
                        break;
                    apStreamingSubdevices[devCnt] = new SAOStreamingSubddevice();
                    apStreamingSubdevices[devCnt].m_iDeviceIndex = iDevIdx;
                    apStreamingSubdevices[devCnt].m_iSubdeviceIndex = iSubdevIdx;
                    devCnt++;
                } while (++iSubdevIdx < iSubdevCnt);
            }
            Console.Write("{0} AO streaming sub-devices found in System\n\n", devCnt);
            for (iTmpI = 0; iTmpI < devCnt; iTmpI++)
            {
                Console.Write("{0}.   Device: {1}  Sub-device: {2}\n", iTmpI + 1, apStreamingSubdevices[iTmpI].m_iDeviceIndex, apStreamingSubdevices[iTmpI].m_iSubdeviceIndex);
            }
            Console.Write("\n\nPress any key to continue\n");
            Console.ReadKey(true);
            Console.Write("\n\n");

            // Outer loop lets the user run one sub-device after another; it ends on an empty
            // choice, an error, or after the one run when there is a single sub-device.
            do
            {
                // #### Choose AO Streaming Sub-Device
                stop = false;
                // With a single sub-device no menu is shown, entry 0 is used, and the outer loop
                // runs only once.
                if (devCnt > 1)
                {
                    do
                    {
                        Console.Write("Choose Subdevice:\n\n");
                        for (iTmpI = 0; iTmpI < devCnt; iTmpI++)
                        {
                            Console.Write("{0}.   Device: {1}  Sub-device: {2}\n", iTmpI + 1, apStreamingSubdevices[iTmpI].m_iDeviceIndex, apStreamingSubdevices[iTmpI].m_iSubdeviceIndex);
                        }
                        Console.Write("\nYour choice (1 - {0}) (RETURN to terminate): ", devCnt);
                        oInput = Console.ReadLine();
                        Console.Write("\n\n");
                        // An empty line ends the program; text that is no number in the menu's
                        // range asks again.
                        if (oInput.Length == 0)
                        {
                            stop = true;
                            break;
                        }
                        if (int.TryParse(oInput, out iTmpI) && 1 <= iTmpI && iTmpI <= devCnt)
                            break;
                    } while (true);

                    if (stop)
                        break;
                    // Converts the 1-based menu number to an array index; iTmpI stays the chosen
                    // entry for the rest of this pass.
                    iTmpI -= 1;
                }
                else
                    iTmpI = 0;

                if (stop)
                    break;

                // #### Configure streaming output
                dRequiredFrequency = 2000.0;
                dFrequency = dRequiredFrequency;
                iActualFrequencyLow = 0;
                iActualFrequencyHigh = 0;
                // dFrequency goes in as the requested rate and comes back as the rate the ticks
                // actually give. The ticks come back split into low and high parts, which become
                // the conversion timer values below.
                iTmpI2 = meIDS.meIOStreamFrequencyToTicks(apStreamingSubdevices[iTmpI].m_iDeviceIndex, apStreamingSubdevices[iTmpI].m_iSubdeviceIndex, 655363, ref dFrequency, out iActualFrequencyLow, out iActualFrequencyHigh, 0);
                if (iTmpI2 != meIDS.ME_ERRNO_SUCCESS)
                {
                    Console.Write("****    meIOStreamFrequencyToTicks - Error: {0}    ****\n\n", iTmpI2);
                    Console.Write("Press any key to terminate\n\n");
                    Console.ReadKey(true);
                    meIDS.meClose(0);
                    return;
                }

                Console.Write("meIOStreamFrequencyToTicks - Required Freq: {0:F2} Achieved Freq: {1:F2} Ticks low: {2} Ticks high: {3}\n\n",
                    dRequiredFrequency, dFrequency, iActualFrequencyLow, iActualFrequencyHigh);

                // Configures a single entry for channel 0, which matches the count of 1 passed to
                // meIOStreamConfig.
                oIOStreamConfig[0] = new meIDS.meIOStreamConfig_t();
                oIOStreamConfig[0].iChannel = 0;
                oIOStreamConfig[0].iStreamConfig = 0;
                oIOStreamConfig[0].iRef = 393217;
                oIOStreamConfig[0].iFlags = meIDS.ME_IO_STREAM_CONFIG_NO_FLAGS;
                // The conversion start ticks are the ones just computed, so samples are produced
                // at the achieved frequency printed above.
                oIOStreamTrigger = new meIDS.meIOStreamTrigger_t();
                oIOStreamTrigger.iAcqStartTrigType = 524289;
                oIOStreamTrigger.iAcqStartTrigChan = 458753;
                oIOStreamTrigger.iAcqStartTicksLow = 0;
                oIOStreamTrigger.iAcqStartTicksHigh = 0;
                oIOStreamTrigger.iScanStartTrigType = 524299;
                oIOStreamTrigger.iConvStartTrigType = 524297;
                oIOStreamTrigger.iConvStartTicksLow = iActualFrequencyLow;
                oIOStreamTrigger.iConvStartTicksHigh = iActualFrequencyHigh;
                oIOStreamTrigger.iFlags = meIDS.ME_IO_STREAM_TRIGGER_NO_FLAGS;
                iTmpI2 = meIDS.meIOStreamConfig(apStreamingSubdevices[iTmpI].m_iDeviceIndex, apStreamingSubdevices[iTmpI].m_iSubdeviceIndex, ref oIOStreamConfig[0], 1, ref oIOStreamTrigger, 0, meIDS.ME_IO_STREAM_CONFIG_NO_FLAGS);
                if (iTmpI2 != meIDS.ME_ERRNO_SUCCESS)
                {
                    Console.Write("****    meIOStreamConfig - Error: {0}    ****\n\n", iTmpI2);
                    Console.Write("Press any key to terminate\n\n");
                    Console.ReadKey(true);
                    meIDS.meClose(0);
                    return;
                }


                // #### get range 0 information
                iTmpI2 = meIDS.meQueryRangeInfo(apStreamingSubdevices[iTmpI].m_iDeviceIndex, apStreamingSubdevices[iTmpI].m_iSubdeviceIndex, 0, out iUnit, out dPhysMin, out dPhysMax, out iMaxData);
                // iMaxData from range 0 is the full-scale raw value that sets the top of every
                // ramp below.
                if (iTmpI2 != meIDS.ME_ERRNO_SUCCESS)
                {
                    Console.Write("****    meQueryRangeInfo - Error: {0}    ****\n\n", iTmpI2);
                    Console.Write("Press any key to terminate\n\n");
                    Console.ReadKey(true);
                    meIDS.meClose(0);
                    return;
                }

                // #### fill buffer
                for (iDataIdx = 0; iDataIdx < 20000; iDataIdx++)
                {
                    // Rising ramp from 0 towards iMaxData over 20000 samples, e.g. with iMaxData
                    // 65535 sample 10000 is 32767; at 2 kHz the buffer lasts 10 seconds.
                    oAnalogData[iDataIdx] = (iDataIdx * iMaxData) / 20000;
                }

                // iBufferLength is passed by ref, so the call can change it; it is set to 20000
                // again before the later write.
                iBufferLength = 20000;
                // This write fills the stream before output is started, and it uses a different
                // write mode value than the writes made on SPACE.
                iTmpI2 = meIDS.meIOStreamWrite(apStreamingSubdevices[iTmpI].m_iDeviceIndex, apStreamingSubdevices[iTmpI].m_iSubdeviceIndex, 1114115, ref oAnalogData[0], ref iBufferLength, meIDS.ME_IO_STREAM_WRITE_NO_FLAGS);

                if (iTmpI2 != meIDS.ME_ERRNO_SUCCESS)
                {
                    Console.Write("****    meIOStreamWrite - Error: {0}    ****\n\n", iTmpI2);
                    Console.Write("Press any key to terminate\n\n");
                    Console.ReadKey(true);
                    // Leaves the outer loop, so the library is closed by the call at the end of
                    // Main rather than here.
                    break;
                }

                Console.Write("Press any key to start the output\n\n");
                Console.Write("Press the ESC key at any time to end the output\n\n");
                Console.ReadKey(true);

                // #### start output
                pioStreamStartSingle[0] = new meIDS.meIOStreamStart_t();
                // The start request names its own device and sub-device, and the count of 1 passed
                // with it covers this single entry.
                pioStreamStartSingle[0].iDevice = apStreamingSubdevices[iTmpI].m_iDeviceIndex;
                pioStreamStartSingle[0].iSubdevice = apStreamingSubdevices[iTmpI].m_iSubdeviceIndex;
                pioStreamStartSingle[0].iStartMode = 1179649;
                pioStreamStartSingle[0].iTimeOut = 5;
                pioStreamStartSingle[0].iFlags = meIDS.ME_IO_STREAM_START_NO_FLAGS;
                pioStreamStartSingle[0].iErrno = meIDS.ME_ERRNO_SUCCESS;
                iTmpI2 = meIDS.meIOStreamStart(ref pioStreamStartSingle[0], 1, meIDS.ME_IO_STREAM_START_NO_FLAGS);
                if (iTmpI2 != meIDS.ME_ERRNO_SUCCESS)
                {
                    Console.Write("****    meIOStreamStart - Error: {0}    ****\n\n", iTmpI2);
                    Console.Write("Press any key to terminate\n\n");
                    Console.ReadKey(true);
                    meIDS.meClose(0);
                    return;
                }

                Console.Write("Output started - \n\n");

                // goLow records which ramp direction was written last, so SPACE presses alternate:
                // the first adds a falling ramp and the next a rising one.
                goLow = false;
                do
                {
                    Console.Write("Press ESC to terminate or SPACE to add a new buffer\n\n");
                    do
                    {
                        // Polls without blocking, so the loop keeps spinning while no key is
                        // pressed; keys other than ESC and SPACE are read and ignored.
                        if (!Console.KeyAvailable)
                            continue;
                        keyInfo = Console.ReadKey(true);
                        if (keyInfo.Key == ConsoleKey.Escape)
                        {
                            stop = true;
                            break;
                        }
                        if (keyInfo.Key == ConsoleKey.Spacebar)
                        {
                            if (goLow)
                            {
                                for (iDataIdx = 0; iDataIdx < 20000; iDataIdx++)
                                    oAnalogData[iDataIdx] = (iDataIdx * iMaxData) / 20000;
                                goLow = false;
                            }
                            else
                            {
                                // Falling ramp: sample 0 is iMaxData and sample 19999 is
                                // iMaxData/20000, for example 3 when iMaxData is 65535.
                                for (iDataIdx = 0; iDataIdx < 20000; iDataIdx++)
                                    oAnalogData[iDataIdx] = ((20000 - iDataIdx) * iMaxData) / 20000;
                                goLow = true;
                            }
                            iBufferLength = 20000;
                            // Adds the new ramp to the running stream; the break then ends the
                            // inner loop, and the prompt is printed again.
                            iTmpI2 = meIDS.meIOStreamWrite(apStreamingSubdevices[iTmpI].m_iDeviceIndex, apStreamingSubdevices[iTmpI].m_iSubdeviceIndex, 1114113, ref oAnalogData[0], ref iBufferLength, meIDS.ME_IO_STREAM_WRITE_NO_FLAGS);
                            break;
                        }
                    } while (true);
                    // Only ESC sets stop; SPACE just returns to the prompt.
                    if (stop)
                        break;
                } while (true);


                // #### stop output
                pioStreamStopSingle[0] = new meIDS.meIOStreamStop_t();
                // The stop request names the same sub-device that was started.
                pioStreamStopSingle[0].iDevice = apStreamingSubdevices[iTmpI].m_iDeviceIndex;
                pioStreamStopSingle[0].iSubdevice = apStreamingSubdevices[iTmpI].m_iSubdeviceIndex;
                pioStreamStopSingle[0].iStopMode = 1245185;
                pioStreamStopSingle[0].iFlags = meIDS.ME_IO_STREAM_STOP_NO_FLAGS;
                pioStreamStopSingle[0].iErrno = meIDS.ME_ERRNO_SUCCESS;
                iTmpI2 = meIDS.meIOStreamStop(ref pioStreamStopSingle[0], 1, meIDS.ME_IO_STREAM_STOP_NO_FLAGS);
                if (iTmpI2 != meIDS.ME_ERRNO_SUCCESS)
                {
                    Console.Write("****    meIOStreamStop - Error: {0}    ****\n\n", iTmpI2);
                    Console.Write("Press any key to terminate\n\n");
                    Console.ReadKey(true);
                    meIDS.meClose(0);
                    return;
                }

                Console.Write("Output ended\n\n");
                Console.Write("Press any key to continue\n");
                Console.ReadKey(true);
            } while (devCnt > 1);

            // Reached after output stops when there is a single sub-device, after an empty menu
            // choice, or after a failed first write.
            meIDS.meClose(0);

            Console.Write("Program completed successfully - Press any key to terminate\n\n");
            Console.ReadKey(true);
        }
    }
}
