/*
 * Finds the first device that has a simultaneous analog-input streaming subdevice, sets up a
 * one-channel, timer-paced acquisition on it, and prints converted samples until ESC is pressed.
 * Main runs a fixed chain of driver calls: count devices, pick a subdevice, turn the delay and
 * frequency into tick pairs, put those ticks into the config and trigger structures, start, read
 * in a loop, stop, close. Each step runs only if the previous call returned ME_ERRNO_SUCCESS; on
 * most failures Main prints the code, waits for a key and calls meClose(0). The deviceNumber and
 * streamSubdev chosen in the scan are passed to every later call.
 */
using meIDS_CS;
using meIDS_CS.lib;
using meIDSTools;
using System;


namespace TestConsole_meIOStreamRead_CS
{
    /// <summary>
    /// Holds only the entry point; all state lives in Main's locals, so nothing persists between
    /// runs.
    /// </summary>
    class TestConsole_meIOStreamRead
    {
        /// <summary>
        /// Nested if/else blocks set the order of steps, so each later call can rely on the values
        /// filled in by the earlier ones.
        /// </summary>
        static void Main(string[] args)
        {

            int iNumDevs;
            int err = 0;
            int deviceIndex = 0;
            // -1 marks that no device has been chosen yet; the check after the scan loop reads it.
            int deviceNumber = -1;
            int deviceVendorID;
            int deviceProductID;
            int deviceSerialNo;
            int deviceBusType;
            int deviceBusNo;
            int deviceBusDevNo;
            int deviceBusFuncNo;
            int devicePlugged;
            // Starts at -1 and is set by meQuerySubdeviceByType through its out parameter.
            int streamSubdev = -1;

            double dblPhysMax;
            double dblPhysMin;
            int iMaxData;
            int iUnit;

            double dblAchievedFrequency = 0;

            // The returned count bounds the scan loop; with zero or a negative count, Main does
            // nothing more.
            iNumDevs = TestConsoleGeneric.TestConsoleMEIDSProlog();

            if (iNumDevs > 0)
            {
                for (deviceIndex = 0; deviceIndex < iNumDevs; deviceIndex++)
                {
                    // Only devicePlugged from this query decides whether the device is probed
                    // further; the other out values are not read later.
                    err = meIDS.meQueryInfoDevice(deviceIndex, out deviceVendorID, out deviceProductID, out deviceSerialNo, out deviceBusType, out deviceBusNo, out deviceBusDevNo, out deviceBusFuncNo, out devicePlugged);
                    // Only devices whose plug state equals ME_DRIVER_TYPE_INITIAL are probed; the
                    // first one that reports a simultaneous-AI streaming subdevice wins and the
                    // scan stops.
                    if (devicePlugged == (int)meIDS_CS.meiDrvrType.ME_DRIVER_TYPE_INITIAL)
                    {
                        // this is a device we can use - query for AI-Streaming sub-devices
                        err = meIDS.meQuerySubdeviceByType(deviceIndex,
                                                     0,
                                                     (int)meIDS_CS.meiSubdevType.ME_TYPE_AI_SIMULTANEOUS,
                                                     (int)meIDS_CS.meiSubdevSubtype.ME_SUBTYPE_STREAMING,
                                                     out streamSubdev);
                        // Success here means the device has a streaming AI subdevice, and
                        // streamSubdev now holds its index.
                        if (err == (int)meIDS_CS.meiError.ME_ERRNO_SUCCESS)
                        {
                            // Because of the break, the lowest qualifying index wins; if devices 0
                            // and 2 both qualify, deviceNumber stays 0.
                            deviceNumber = deviceIndex;
                            break;
                        }
                    }
                }

                // Still -1 only if no device in the range 0 to iNumDevs-1 passed both checks.
                if (deviceNumber == -1)
                {
                    Console.Write("****   No AI-Streaming sub-device found in system    ****\n\n", err);
                    Console.Write("Press any key to terminate\n\n");
                    Console.ReadKey(true);

                    // Closes the driver before Main returns, even though no stream was configured.
                    meIDS.meClose(0);
                }
                else
                {
                    Console.Write("Device: {0}, Subdevice: {1} is an AI-Streaming device\n\n", deviceNumber, streamSubdev);

                    // convert the required acquisition start delay to ticks
                    int iAcqTicksLow = 0;
                    int iAcqTicksHigh = 0;
                    // A requested start delay of zero; it is passed by ref, so the call may
                    // replace it with the value the hardware can actually give.
                    double dblRequiredDelayTime = 0;

                    // The tick count comes back as a low and a high int, both copied unchanged
                    // into the acquisition-start fields of the trigger.
                    err = meIDS.meIOStreamTimeToTicks(deviceNumber, streamSubdev, (int)meIDS_CS.meiTimer.ME_TIMER_ACQ_START, ref dblRequiredDelayTime, out iAcqTicksLow, out iAcqTicksHigh, (int)meIDS_CS.meiIOStreamTimeToTicksFlags.ME_IO_STREAM_TIME_TO_TICKS_FLAG_DEFAULT);

                    if (err != (int)meIDS_CS.meiError.ME_ERRNO_SUCCESS)
                    {
                        Console.Write("****    meIOStreamTimeToTicks - Error: {0}    ****\n\n", err);
                        Console.Write("Press any key to terminate\n\n");
                        Console.ReadKey(true);

                        meIDS.meClose(0);
                    }
                    else
                    {
                        // convert the required scan frequency to ticks and GET THE FREQUENCY WE CAN ACTUALLY ACHIEVE - we can simply set the frequency to this actual 
                        // achievable frequency to make sure we use this
                        dblAchievedFrequency = 10;
                        // Saves the requested 10 before the ref call overwrites
                        // dblAchievedFrequency, so the print below can show both the requested and
                        // the achieved rate.
                        double dblRequiredFrequency = dblAchievedFrequency;

                        int iScanTicksLow = 0;
                        int iScanTicksHigh = 0;

                        // Ticks for the scan-start timer; these later set how often the
                        // timer-triggered scans repeat.
                        err = meIDS.meIOStreamFrequencyToTicks(deviceNumber, streamSubdev, (int)meIDS_CS.meiTimer.ME_TIMER_SCAN_START, ref dblAchievedFrequency, out iScanTicksLow, out iScanTicksHigh, (int)meIDS_CS.meiIOStreamFrequencyToTicksFlags.ME_IO_STREAM_FREQUENCY_TO_TICKS_FLAG_DEFAULT);

                        if (err != (int)meIDS_CS.meiError.ME_ERRNO_SUCCESS)
                        {
                            Console.Write("****    meIOStreamFrequencyToTicks - Error: {0}    ****\n\n", err);
                            Console.Write("Press any key to terminate\n\n");
                            Console.ReadKey(true);

                            meIDS.meClose(0);
                        }
                        else
                        {
                            Console.Write("meIOStreamFrequencyToTicks - Required Freq: {0:F2} Achieved Freq: {1:F2} Ticks low: {2} Ticks high: {3}\n\n", dblRequiredFrequency, dblAchievedFrequency, iScanTicksLow, iScanTicksHigh);

                            // convert the required conversion time to ticks 
                            int iConvTicksLow = 0;
                            int iConvTicksHigh = 0;
                            // Set back to zero because the earlier ref call may have changed it,
                            // so the conversion timer also gets a zero-time request.
                            dblRequiredDelayTime = 0;

                            err = meIDS.meIOStreamTimeToTicks(deviceNumber, streamSubdev, (int)meIDS_CS.meiTimer.ME_TIMER_CONV_START, ref dblRequiredDelayTime, out iConvTicksLow, out iConvTicksHigh, (int)meIDS_CS.meiIOStreamTimeToTicksFlags.ME_IO_STREAM_TIME_TO_TICKS_FLAG_DEFAULT);

                            if (err != (int)meIDS_CS.meiError.ME_ERRNO_SUCCESS)
                            {
                                Console.Write("****    meIOStreamTimeToTicks - Error: {0}    ****\n\n", err);
                                Console.Write("Press any key to terminate\n\n");
                                Console.ReadKey(true);

                                meIDS.meClose(0);
                            }
                            else
                            {
                                //Configure for a 1 channel continuous acquisition
                                meIDS_CS.meIDS.meIOStreamConfig_t[] streamConfig = new meIDS.meIOStreamConfig_t[1];
                                // One entry for channel 0; the count passed to meIOStreamConfig
                                // must match this array's length.
                                streamConfig[0].iChannel = 0;
                                streamConfig[0].iStreamConfig = 0;
                                // Channel 0 is measured against analog ground.
                                streamConfig[0].iRef = (int)meiIORef.ME_REF_AI_GROUND;
                                streamConfig[0].iFlags = (int)meiIOStreamConfigFlags.ME_IO_STREAM_CONFIG_FLAG_DEFAULT;

                                meIDS.meIOStreamTrigger_t streamTrigger = new meIDS.meIOStreamTrigger_t();

                                // Acquisition starts on a delayed software trigger timed by the
                                // timer channel, using the ticks for zero delay computed earlier.
                                streamTrigger.iAcqStartTrigType = (int)meiIOStreamTrigType.ME_IO_STREAM_TRIG_TYPE_DELAYED_SOFTWARE;
                                streamTrigger.iAcqStartTrigChan = (int)meiIOStreamTrigChan.ME_IO_STREAM_TRIG_CHAN_TIMER;
                                streamTrigger.iAcqStartTicksLow = iAcqTicksLow;
                                streamTrigger.iAcqStartTicksHigh = iAcqTicksHigh;

                                // Scans and conversions are both timer-paced, each using its own
                                // tick pair from the conversions above.
                                streamTrigger.iScanStartTrigType = (int)meiIOStreamTrigType.ME_IO_STREAM_TRIG_TYPE_TIMER;
                                streamTrigger.iScanStartTicksLow = iScanTicksLow;
                                streamTrigger.iScanStartTicksHigh = iScanTicksHigh;
                                streamTrigger.iConvStartTrigType = (int)meiIOStreamTrigType.ME_IO_STREAM_TRIG_TYPE_TIMER;
                                streamTrigger.iConvStartTicksLow = iConvTicksLow;
                                streamTrigger.iConvStartTicksHigh = iConvTicksHigh;


                                streamTrigger.iFlags = (int)meiIOStreamTrigFlags.ME_IO_STREAM_TRIG_FLAG_DEFAULT;

                                // The first array element is passed by ref with count 1, so adding
                                // channels means growing the array and this count together.
                                err = meIDS.meIOStreamConfig(deviceNumber, streamSubdev, ref streamConfig[0], 1, ref streamTrigger, 2, (int)meiIOStreamConfigFlags.ME_IO_STREAM_CONFIG_FLAG_DEFAULT);

                                if (err != (int)meIDS_CS.meiError.ME_ERRNO_SUCCESS)
                                {
                                    Console.Write("****    meIOStreamConfig - Error: {0}    ****\n\n", err);
                                    Console.Write("Press any key to terminate\n\n");
                                    Console.ReadKey(true);

                                    meIDS.meClose(0);
                                }
                                else
                                {

                                    // Range 0 of the subdevice gives the physical min/max and the
                                    // top digital code; the read loop uses these three values to
                                    // turn raw samples into volts.
                                    err = meIDS.meQueryRangeInfo(deviceNumber, streamSubdev, 0, out iUnit, out dblPhysMin, out dblPhysMax, out iMaxData);

                                    Console.Write("d_phys_min: {0:F2} d_phys_max: {1:F2} i_digital_max: {2}\n\n", dblPhysMin, dblPhysMax, iMaxData);

                                    Console.Write("Press any key to start the acquisition\n\n");
                                    Console.Write("Press the ESC key at any time to end the acquisition\n\n");
                                    // Blocks until a key is pressed; the key is discarded so it
                                    // does not end the loop.
                                    Console.ReadKey(true);

                                    meIDS_CS.meIDS.meIOStreamStart_t[] iosStart = new meIDS.meIOStreamStart_t[1];
                                    iosStart[0].iDevice = deviceNumber;
                                    iosStart[0].iSubdevice = streamSubdev;
                                    // Blocking start mode with a timeout of 5, set per subdevice
                                    // in this one-element start list.
                                    iosStart[0].iStartMode = (int)meiIOStreamStartMode.ME_IO_STREAM_START_MODE_BLOCKING;
                                    iosStart[0].iTimeOut = 5;
                                    iosStart[0].iFlags = (int)meiIOStreamStartStopFlags.ME_IO_STREAM_START_STOP_FLAG_DEFAULT;
                                    iosStart[0].iErrno = 0;
                                    // The list count of 1 matches the one-element iosStart array.
                                    err = meIDS.meIOStreamStart(ref iosStart[0], 1, (int)meiIOStreamStartStopFlags.ME_IO_STREAM_START_STOP_FLAG_DEFAULT);
                                    if (err != (int)meiError.ME_ERRNO_SUCCESS)
                                    {
                                        Console.Write("****    meIOStreamStart - Error: {0}    ****\n\n", err);
                                        Console.Write("Press any key to terminate\n\n");
                                        Console.ReadKey(true);

                                        meIDS.meClose(0);
                                    }
                                    else
                                    {
                                        Console.Write("Acquisition started\n\n");
                                        // Stops only on ESC or a read error; KeyAvailable is
                                        // checked first so waiting for the keyboard never stalls
                                        // the reads, and other keys are read and ignored.
                                        while (true)
                                        {
                                            if (Console.KeyAvailable == true)
                                            {
                                                ConsoleKeyInfo cki;
                                                cki = Console.ReadKey(true);

                                                if (cki.Key == ConsoleKey.Escape)
                                                {
                                                    break;
                                                }
                                            }

                                            // A new 4096-element buffer on each pass; only the
                                            // first iCount entries are filled and printed.
                                            int[] iData = new int[4096];
                                            double dblData;
                                            // Asks for 10 values; iCount is passed by ref, and the
                                            // print loop uses the value it holds after the call.
                                            int iCount = 10;

                                            // Passes the first buffer element by reference, so the
                                            // driver writes samples starting at iData[0] in
                                            // continuous read mode.
                                            err = meIDS.meIOStreamRead(deviceNumber, streamSubdev, (int)meIDS_CS.meiIOStreamRead.ME_IO_STREAM_READ_MODE_CONTINUOUS, out iData[0], ref iCount, (int)meiIOStreamReadFlags.ME_IO_STREAM_READ_FLAG_DEFAULT);

                                            if (err != (int)meiError.ME_ERRNO_SUCCESS)
                                            {
                                                Console.Write("****    meIOStreamRead - Error: {0}    ****\n\n", err);
                                                Console.Write("Press any key to terminate\n\n");
                                                Console.ReadKey(true);
                                                // Leaves the loop and goes on to the stop step
                                                // rather than calling meClose directly, so the
                                                // stream is still stopped before the program ends.
                                                break;

                                            }
                                            else
                                            {
                                                for (int i=0; i<iCount; i++)
                                                {
                                                    // Scales the raw code with the range values from
                                                    // meQueryRangeInfo; the "V" printed after it is
                                                    // fixed text, not a unit read from iUnit.
                                                    err = meIDS.meUtilityDigitalToPhysical(dblPhysMin, dblPhysMax, iMaxData, iData[i], 0, 0, out dblData);

                                                    Console.Write("{0}  -  {1:F2} V\n",iData[i],dblData);
                                                }

                                            }

                                        }

                                        // Stops at once and drops unread data, which suits an ESC
                                        // abort or a read error.
                                        meIDS_CS.meIDS.meIOStreamStop_t[] iosStop = new meIDS.meIOStreamStop_t[1];
                                        iosStop[0].iDevice = deviceNumber;
                                        iosStop[0].iSubdevice = streamSubdev;
                                        iosStop[0].iStopMode = (int)meiIOStreamStopMode.ME_IO_STREAM_STOP_MODE_IMMEDIATE_NO_FLUSH;
                                        iosStop[0].iFlags = (int)meiIOStreamStartStopFlags.ME_IO_STREAM_START_STOP_FLAG_DEFAULT;
                                        iosStop[0].iErrno = 0;
                                        // As with start, one stop struct and a count of 1.
                                        err = meIDS.meIOStreamStop(ref iosStop[0], 1, (int)meiIOStreamStartStopFlags.ME_IO_STREAM_START_STOP_FLAG_DEFAULT);

                                        if (err != (int)meiError.ME_ERRNO_SUCCESS)
                                        {
                                            Console.Write("****    meIOStreamStop - Error: {0}    ****\n\n", err);
                                            Console.Write("Press any key to terminate\n\n");
                                            Console.ReadKey(true);

                                            meIDS.meClose(0);
                                        }
                                        else
                                        {
                                            Console.Write("Acquisition ended\n\n");
                                            // Closes the driver before the final prompt, so the
                                            // wait for a key happens after the hardware is
                                            // released.
                                            meIDS.meClose(0);

                                            Console.Write("Program completed successfully - Press any key to terminate\n\n");
                                            Console.ReadKey(true);
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }
    }
}
