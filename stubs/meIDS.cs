// Stand-in for the measurement driver library and the devices behind it. The real driver and
// hardware cannot be had here; this library answers the calls that the programs make from a plain
// text device description (see README.md) and keeps the device state in memory. Outputs the
// device is told to make are appended to the file named by DEVICE_LOG.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;

namespace meIDS_CS
{
    public class meIDS
    {
        protected meIDS() { }

        public const int ME_ERRNO_SUCCESS = 0;
        internal const int ME_ERRNO_NOT_OPEN = 1;
        internal const int ME_ERRNO_INVALID_DEVICE = 2;
        internal const int ME_ERRNO_INVALID_SUBDEVICE = 3;
        internal const int ME_ERRNO_INVALID_CHANNEL = 4;
        internal const int ME_ERRNO_INVALID_RANGE = 5;
        internal const int ME_ERRNO_INVALID_VALUE = 6;
        internal const int ME_ERRNO_INVALID_TYPE = 7;
        internal const int ME_ERRNO_NOMORE_SUBDEVICE_TYPE = 8;
        internal const int ME_ERRNO_SUBDEVICE_BUSY = 9;
        internal const int ME_ERRNO_NOT_CONFIGURED = 10;
        internal const int ME_ERRNO_TIMEOUT = 11;
        internal const int ME_ERRNO_DESCRIPTION = 12;

        static readonly Dictionary<int, string> messages = new Dictionary<int, string>
        {
            { ME_ERRNO_SUCCESS, "No error" },
            { ME_ERRNO_NOT_OPEN, "The driver is not open" },
            { ME_ERRNO_INVALID_DEVICE, "Invalid device index" },
            { ME_ERRNO_INVALID_SUBDEVICE, "Invalid sub-device index" },
            { ME_ERRNO_INVALID_CHANNEL, "Invalid channel index" },
            { ME_ERRNO_INVALID_RANGE, "Invalid range or single configuration" },
            { ME_ERRNO_INVALID_VALUE, "Invalid value" },
            { ME_ERRNO_INVALID_TYPE, "The sub-device is not of a type that supports this call" },
            { ME_ERRNO_NOMORE_SUBDEVICE_TYPE, "No further sub-device of this type" },
            { ME_ERRNO_SUBDEVICE_BUSY, "The sub-device is busy" },
            { ME_ERRNO_NOT_CONFIGURED, "The sub-device is not configured or not started" },
            { ME_ERRNO_TIMEOUT, "Timeout: no input signal" },
            { ME_ERRNO_DESCRIPTION, "The device description cannot be read" },
        };

        const int LIBRARY_VERSION = 0x02010000;
        const int MAIN_DRIVER_VERSION = 0x02010003;

        const int ME_TYPE_AO = 0x180001;
        const int ME_TYPE_AI = 0x180002;
        public const int ME_TYPE_CTR = 0x180006;
        const int ME_TYPE_EXT_IRQ = 0x180007;
        const int ME_TYPE_FO = 0x180009;
        const int ME_TYPE_FI = 0x18000A;
        const int ME_SUBTYPE_STREAMING = 0x190002;
        const int ME_SUBTYPE_CTR_8254 = 0x190003;
        const int ME_UNIT_ANY = 0x170003;
        const int ME_DIR_INPUT = 0xF0001;
        const int ME_DIR_OUTPUT = 0xF0002;
        const int ME_FLAG_FIRST_PHASE = 0x800;
        const int ME_IRQ_EDGE_RISING = 0xC0001;
        const int ME_IRQ_EDGE_FALLING = 0xC0002;
        const int ME_IRQ_EDGE_ANY = 0xC0003;

        public const int ME_CLOSE_NO_FLAGS = 0;
        public const int ME_REF_CTR_EXTERNAL = 0x1C0001;
        public const int ME_REF_CTR_INTERNAL_1MHZ = 0x1C0002;
        public const int ME_REF_CTR_INTERNAL_10MHZ = 0x1C0003;
        public const int ME_REF_CTR_PREVIOUS = 0x1C0004;
        public const int ME_PWM_START_NO_FLAGS = 0;
        public const int ME_PWM_START_CONNECT_INTERNAL = 1;
        public const int ME_IO_STREAM_CONFIG_NO_FLAGS = 0;
        public const int ME_IO_STREAM_TRIGGER_NO_FLAGS = 0;
        public const int ME_IO_STREAM_WRITE_NO_FLAGS = 0;
        public const int ME_IO_STREAM_START_NO_FLAGS = 0;
        public const int ME_IO_STREAM_STOP_NO_FLAGS = 0;

        public struct meIOSingle_t
        {
            public int iDevice;
            public int iSubdevice;
            public int iChannel;
            public int iDir;
            public int iValue;
            public int iTimeOut;
            public int iFlags;
            public int iErrno;
        }

        public struct meIOStreamConfig_t
        {
            public int iChannel;
            public int iStreamConfig;
            public int iRef;
            public int iFlags;
        }

        public struct meIOStreamTrigger_t
        {
            public int iAcqStartTrigType;
            public int iAcqStartTrigChan;
            public int iAcqStartTicksLow;
            public int iAcqStartTicksHigh;
            public int iScanStartTrigType;
            public int iScanStartTicksLow;
            public int iScanStartTicksHigh;
            public int iConvStartTrigType;
            public int iConvStartTicksLow;
            public int iConvStartTicksHigh;
            public int iFlags;
        }

        public struct meIOStreamStart_t
        {
            public int iDevice;
            public int iSubdevice;
            public int iStartMode;
            public int iTimeOut;
            public int iFlags;
            public int iErrno;
        }

        public struct meIOStreamStop_t
        {
            public int iDevice;
            public int iSubdevice;
            public int iStopMode;
            public int iFlags;
            public int iErrno;
        }

        public delegate int meIOIrqCB_t(int iDevice, int iSubdevice, int iChannel, int iIrqCount, int iValue, IntPtr pContext, int iErrorCode);

        static List<Device> devices;

        // ---- Library, driver and errors ----

        public static int meErrorSetDefaultProc(int iSwitch)
        {
            // The switch is ignored and no default error procedure is put in place, so this stub
            // reports errors only through return codes, whereas the real library's default
            // procedure reports each failing call itself once it is switched on.
            return ME_ERRNO_SUCCESS;
        }

        public static int meErrorGetMessage(int iErrorCode, StringBuilder pcErrorMsg, int iCount)
        {
            string message;
            Fill(pcErrorMsg, messages.TryGetValue(iErrorCode, out message) ? message : "Unknown error " + iErrorCode, iCount);
            return ME_ERRNO_SUCCESS;
        }

        public static int meQueryVersionLibrary(out int piVersion)
        {
            // A fixed number is handed back here rather than the version of an installed library.
            piVersion = LIBRARY_VERSION;
            return ME_ERRNO_SUCCESS;
        }

        public static int meOpen(int iFlags)
        {
            Close();
            string path = Environment.GetEnvironmentVariable("DEVICE_DESCRIPTION");
            if (string.IsNullOrEmpty(path))
                path = Path.Combine(Path.GetDirectoryName(typeof(meIDS).Assembly.Location), "device-description.txt");
            try
            {
                devices = Description.Read(path);
            }
            catch (Exception)
            {
                return ME_ERRNO_DESCRIPTION;
            }
            return ME_ERRNO_SUCCESS;
        }

        public static int meClose(int iFlags)
        {
            if (devices == null)
                return ME_ERRNO_NOT_OPEN;
            Close();
            return ME_ERRNO_SUCCESS;
        }

        static void Close()
        {
            if (devices != null)
                foreach (Subdevice s in devices.SelectMany(d => d.Subdevices))
                    StopIrq(s);
            devices = null;
        }

        public static int meQueryVersionMainDriver(out int piVersion)
        {
            // The fixed driver version is written out even when the call fails with
            // ME_ERRNO_NOT_OPEN, so callers must check the return code before trusting it.
            piVersion = MAIN_DRIVER_VERSION;
            return devices == null ? ME_ERRNO_NOT_OPEN : ME_ERRNO_SUCCESS;
        }

        // ---- Queries ----

        public static int meQueryNumberDevices(out int piNumber)
        {
            piNumber = devices == null ? 0 : devices.Count;
            return devices == null ? ME_ERRNO_NOT_OPEN : ME_ERRNO_SUCCESS;
        }

        public static int meQueryInfoDevice(int iDevice, out int piVendorId, out int piDeviceId, out int piSerialNo, out int piBusType,
            out int piBusNo, out int piDevNo, out int piFuncNo, out int piPlugged)
        {
            Device d;
            int err = Find(iDevice, out d);
            int[] info = d == null ? new int[8] : d.Info;
            piVendorId = info[0];
            piDeviceId = info[1];
            piSerialNo = info[2];
            piBusType = info[3];
            piBusNo = info[4];
            piDevNo = info[5];
            piFuncNo = info[6];
            piPlugged = info[7];
            return err;
        }

        public static int meQueryNameDevice(int iDevice, StringBuilder pcName, int iCount)
        {
            return QueryText(iDevice, pcName, iCount, d => d.Name);
        }

        public static int meQueryDescriptionDevice(int iDevice, StringBuilder pcDescription, int iCount)
        {
            return QueryText(iDevice, pcDescription, iCount, d => d.Description);
        }

        public static int meQueryNameDeviceDriver(int iDevice, StringBuilder pcName, int iCount)
        {
            return QueryText(iDevice, pcName, iCount, d => d.DriverName);
        }

        static int QueryText(int device, StringBuilder buffer, int count, Func<Device, string> text)
        {
            Device d;
            int err = Find(device, out d);
            if (err == ME_ERRNO_SUCCESS)
                Fill(buffer, text(d), count);
            return err;
        }

        public static int meQueryVersionDeviceDriver(int iDevice, out int piVersion)
        {
            Device d;
            int err = Find(iDevice, out d);
            piVersion = d == null ? 0 : d.DriverVersion;
            return err;
        }

        public static int meQueryNumberSubdevices(int iDevice, out int piNumber)
        {
            Device d;
            int err = Find(iDevice, out d);
            piNumber = d == null ? 0 : d.Subdevices.Count;
            return err;
        }

        public static int meQuerySubdeviceType(int iDevice, int iSubdevice, out int piType, out int piSubtype)
        {
            Subdevice s;
            int err = Find(iDevice, iSubdevice, out s);
            piType = s == null ? 0 : s.Type;
            piSubtype = s == null ? 0 : s.Subtype;
            return err;
        }

        public static int meQueryNumberChannels(int iDevice, int iSubdevice, out int piNumber)
        {
            Subdevice s;
            int err = Find(iDevice, iSubdevice, out s);
            piNumber = s == null ? 0 : s.Channels;
            return err;
        }

        public static int meQuerySubdeviceCaps(int iDevice, int iSubdevice, out int piCaps)
        {
            Subdevice s;
            int err = Find(iDevice, iSubdevice, out s);
            piCaps = s == null ? 0 : s.Caps;
            return err;
        }

        public static int meQuerySubdeviceByType(int iDevice, int iStartSubdevice, int iType, int iSubtype, out int piSubdevice)
        {
            Device d;
            int err = Find(iDevice, out d);
            piSubdevice = iStartSubdevice;
            if (err != ME_ERRNO_SUCCESS)
                return err;
            for (int i = Math.Max(iStartSubdevice, 0); i < d.Subdevices.Count; i++)
            {
                if (d.Subdevices[i].Type == iType && d.Subdevices[i].Subtype == iSubtype)
                {
                    piSubdevice = i;
                    return ME_ERRNO_SUCCESS;
                }
            }
            return ME_ERRNO_NOMORE_SUBDEVICE_TYPE;
        }

        public static int meQueryNumberRanges(int iDevice, int iSubdevice, int iUnit, out int piNumber)
        {
            Subdevice s;
            int err = Find(iDevice, iSubdevice, out s);
            piNumber = s == null ? 0 : s.Ranges.Count(r => iUnit == ME_UNIT_ANY || r.Unit == iUnit);
            return err;
        }

        public static int meQueryRangeInfo(int iDevice, int iSubdevice, int iRange, out int piUnit, out double pdMin, out double pdMax, out int piMaxData)
        {
            Subdevice s;
            int err = Find(iDevice, iSubdevice, out s);
            if (err == ME_ERRNO_SUCCESS && (iRange < 0 || iRange >= s.Ranges.Count))
                err = ME_ERRNO_INVALID_RANGE;
            Range r = err == ME_ERRNO_SUCCESS ? s.Ranges[iRange] : new Range();
            piUnit = r.Unit;
            pdMin = r.Min;
            pdMax = r.Max;
            piMaxData = r.MaxData;
            return err;
        }

        // ---- Conversions ----

        public static int meUtilityPhysicalToDigital(double dMin, double dMax, int iMaxData, double dPhysical, out int piData)
        {
            piData = 0;
            if (!(dMax > dMin) || iMaxData <= 0 || !(dPhysical >= dMin && dPhysical <= dMax))
                return ME_ERRNO_INVALID_VALUE;
            piData = Digital(dMin, dMax, iMaxData, dPhysical);
            return ME_ERRNO_SUCCESS;
        }

        public static int meUtilityDigitalToPhysical(double dMin, double dMax, int iMaxData, int iData, int iModuleType, double dRefValue, out double pdPhysical)
        {
            pdPhysical = 0;
            if (!(dMax > dMin) || iMaxData <= 0 || iData < 0 || iData > iMaxData)
                return ME_ERRNO_INVALID_VALUE;
            pdPhysical = dMin + iData * (dMax - dMin) / iMaxData;
            return ME_ERRNO_SUCCESS;
        }

        static int Digital(double min, double max, int maxData, double physical)
        {
            return (int)Math.Max(0, Math.Min(maxData, Math.Round((physical - min) * maxData / (max - min))));
        }

        public static int meIOSingleTimeToTicks(int iDevice, int iSubdevice, int iTimer, ref double pdTime, out int piTicksLow, out int piTicksHigh, int iFlags)
        {
            return TimeToTicks(iDevice, iSubdevice, ref pdTime, out piTicksLow, out piTicksHigh);
        }

        public static int meIOStreamTimeToTicks(int iDevice, int iSubdevice, int iTimer, ref double pdTime, out int piTicksLow, out int piTicksHigh, int iFlags)
        {
            return TimeToTicks(iDevice, iSubdevice, ref pdTime, out piTicksLow, out piTicksHigh);
        }

        static int TimeToTicks(int device, int subdevice, ref double time, out int ticksLow, out int ticksHigh)
        {
            Subdevice s;
            int err = Find(device, subdevice, out s);
            ticksLow = ticksHigh = 0;
            if (err != ME_ERRNO_SUCCESS)
                return err;
            double ticks = Math.Round(time * s.Device.TimerBase);
            if (!(ticks >= 0 && ticks <= int.MaxValue))
                return ME_ERRNO_INVALID_VALUE;
            ticksLow = (int)ticks;
            time = ticks / s.Device.TimerBase;
            return ME_ERRNO_SUCCESS;
        }

        public static int meIOStreamFrequencyToTicks(int iDevice, int iSubdevice, int iTimer, ref double pdFrequency, out int piTicksLow, out int piTicksHigh, int iFlags)
        {
            Subdevice s;
            int err = Find(iDevice, iSubdevice, out s);
            piTicksLow = piTicksHigh = 0;
            if (err != ME_ERRNO_SUCCESS)
                return err;
            double ticks = Math.Round(s.Device.TimerBase / pdFrequency);
            if (!(pdFrequency > 0 && ticks >= 1 && ticks <= int.MaxValue))
                return ME_ERRNO_INVALID_VALUE;
            piTicksLow = (int)ticks;
            pdFrequency = s.Device.TimerBase / ticks;
            return ME_ERRNO_SUCCESS;
        }

        public static int meIOSingleTicksToTime(int iDevice, int iSubdevice, int iTimer, int iTicksLow, int iTicksHigh, out double pdTime, int iFlags)
        {
            Subdevice s;
            int err = Find(iDevice, iSubdevice, out s);
            pdTime = s == null ? 0 : (((long)iTicksHigh << 32) | (uint)iTicksLow) / s.Device.TimerBase;
            return err;
        }

        // ---- Single values ----

        public static int meIOSingleConfig(int iDevice, int iSubdevice, int iChannel, int iSingleConfig, int iRef, int iTrigChan, int iTrigType, int iTrigEdge, int iFlags)
        {
            Subdevice s;
            int err = Find(iDevice, iSubdevice, iChannel, out s);
            if (err != ME_ERRNO_SUCCESS)
                return err;
            if ((s.Type == ME_TYPE_AI || s.Type == ME_TYPE_AO) && (iSingleConfig < 0 || iSingleConfig >= s.Ranges.Count))
                return ME_ERRNO_INVALID_RANGE;
            s.Config[iChannel] = iSingleConfig;
            if (s.Type == ME_TYPE_FO)
                Log("config device {0} subdevice {1} channel {2} port 0x{3:X} output 0x{4:X}", iDevice, iSubdevice, iChannel, iSingleConfig, iTrigChan);
            return ME_ERRNO_SUCCESS;
        }

        public static unsafe int meIOSingle(ref meIOSingle_t pSingle, int iCount, int iFlags)
        {
            int result = ME_ERRNO_SUCCESS;
            fixed (meIOSingle_t* p = &pSingle)
            {
                for (int i = 0; i < iCount; i++)
                {
                    p[i].iErrno = Single(ref p[i]);
                    if (result == ME_ERRNO_SUCCESS)
                        result = p[i].iErrno;
                }
            }
            return result;
        }

        static int Single(ref meIOSingle_t io)
        {
            Subdevice s;
            int err = Find(io.iDevice, io.iSubdevice, io.iChannel, out s);
            if (err != ME_ERRNO_SUCCESS)
                return err;
            bool write = io.iDir == ME_DIR_OUTPUT;
            if (!write && io.iDir != ME_DIR_INPUT)
                return ME_ERRNO_INVALID_VALUE;
            int range;
            switch (s.Type)
            {
                case ME_TYPE_AI:
                    if (write)
                        return ME_ERRNO_INVALID_TYPE;
                    if (!s.Config.TryGetValue(io.iChannel, out range))
                        return ME_ERRNO_NOT_CONFIGURED;
                    io.iValue = s.Ranges[range].Digital(s.NextVoltage(io.iChannel));
                    return ME_ERRNO_SUCCESS;
                case ME_TYPE_AO:
                    if (!write)
                    {
                        s.Values.TryGetValue(io.iChannel, out io.iValue);
                        return ME_ERRNO_SUCCESS;
                    }
                    if (!s.Config.TryGetValue(io.iChannel, out range))
                        return ME_ERRNO_NOT_CONFIGURED;
                    if (io.iValue < 0 || io.iValue > s.Ranges[range].MaxData)
                        return ME_ERRNO_INVALID_VALUE;
                    s.Values[io.iChannel] = io.iValue;
                    Log("write device {0} subdevice {1} channel {2} value {3}", io.iDevice, io.iSubdevice, io.iChannel, io.iValue);
                    return ME_ERRNO_SUCCESS;
                case ME_TYPE_FI:
                    double[] signal;
                    if (write)
                        return ME_ERRNO_INVALID_TYPE;
                    if (!s.Signals.TryGetValue(io.iChannel, out signal))
                    {
                        Thread.Sleep(Math.Max(io.iTimeOut, 0));
                        return ME_ERRNO_TIMEOUT;
                    }
                    io.iValue = (int)Math.Round(signal[(io.iFlags & ME_FLAG_FIRST_PHASE) != 0 ? 1 : 0] * s.Device.TimerBase);
                    return ME_ERRNO_SUCCESS;
                case ME_TYPE_FO:
                    bool firstPhase = (io.iFlags & ME_FLAG_FIRST_PHASE) != 0;
                    Dictionary<int, int> timer = firstPhase ? s.FirstPhaseTicks : s.TotalTicks;
                    if (!write)
                    {
                        timer.TryGetValue(io.iChannel, out io.iValue);
                        return ME_ERRNO_SUCCESS;
                    }
                    if (io.iValue < 0)
                        return ME_ERRNO_INVALID_VALUE;
                    timer[io.iChannel] = io.iValue;
                    Log("write device {0} subdevice {1} channel {2} {3} ticks {4} flags 0x{5:X}", io.iDevice, io.iSubdevice, io.iChannel, firstPhase ? "first phase" : "total", io.iValue, io.iFlags);
                    return ME_ERRNO_SUCCESS;
                default:
                    return ME_ERRNO_INVALID_TYPE;
            }
        }

        // ---- Streams ----

        public static unsafe int meIOStreamConfig(int iDevice, int iSubdevice, ref meIOStreamConfig_t pConfigList, int iCount, ref meIOStreamTrigger_t pTrigger, int iFifoIrqThreshold, int iFlags)
        {
            Subdevice s;
            int err = Find(iDevice, iSubdevice, out s);
            if (err != ME_ERRNO_SUCCESS)
                return err;
            if (s.Subtype != ME_SUBTYPE_STREAMING)
                return ME_ERRNO_INVALID_TYPE;
            if (s.Running)
                return ME_ERRNO_SUBDEVICE_BUSY;
            if (iCount < 1)
                return ME_ERRNO_INVALID_VALUE;
            int[] channels = new int[iCount];
            int[] ranges = new int[iCount];
            fixed (meIOStreamConfig_t* p = &pConfigList)
            {
                for (int i = 0; i < iCount; i++)
                {
                    if (p[i].iChannel < 0 || p[i].iChannel >= s.Channels)
                        return ME_ERRNO_INVALID_CHANNEL;
                    if (p[i].iStreamConfig < 0 || p[i].iStreamConfig >= s.Ranges.Count)
                        return ME_ERRNO_INVALID_RANGE;
                    channels[i] = p[i].iChannel;
                    ranges[i] = p[i].iStreamConfig;
                }
            }
            // One scan samples every listed channel; without a scan timer the conversions pace it.
            long scanTicks = ((long)pTrigger.iScanStartTicksHigh << 32) | (uint)pTrigger.iScanStartTicksLow;
            long convTicks = ((long)pTrigger.iConvStartTicksHigh << 32) | (uint)pTrigger.iConvStartTicksLow;
            long periodTicks = scanTicks > 0 ? scanTicks : convTicks * iCount;
            if (periodTicks <= 0)
                return ME_ERRNO_INVALID_VALUE;
            s.StreamChannels = channels;
            s.StreamRanges = ranges;
            s.StreamRate = s.Device.TimerBase / periodTicks;
            s.StreamSamples = 0;
            return ME_ERRNO_SUCCESS;
        }

        public static unsafe int meIOStreamStart(ref meIOStreamStart_t pStartList, int iCount, int iFlags)
        {
            int result = ME_ERRNO_SUCCESS;
            fixed (meIOStreamStart_t* p = &pStartList)
            {
                for (int i = 0; i < iCount; i++)
                {
                    Subdevice s;
                    int err = Find(p[i].iDevice, p[i].iSubdevice, out s);
                    if (err == ME_ERRNO_SUCCESS && s.StreamChannels == null)
                        err = ME_ERRNO_NOT_CONFIGURED;
                    else if (err == ME_ERRNO_SUCCESS && s.Running)
                        err = ME_ERRNO_SUBDEVICE_BUSY;
                    if (err == ME_ERRNO_SUCCESS)
                    {
                        s.Running = true;
                        s.StreamClock = Stopwatch.StartNew();
                        Log("stream start device {0} subdevice {1} rate {2} Hz samples {3}", p[i].iDevice, p[i].iSubdevice, s.StreamRate, s.StreamSamples);
                    }
                    p[i].iErrno = err;
                    if (result == ME_ERRNO_SUCCESS)
                        result = err;
                }
            }
            return result;
        }

        public static unsafe int meIOStreamStop(ref meIOStreamStop_t pStopList, int iCount, int iFlags)
        {
            int result = ME_ERRNO_SUCCESS;
            fixed (meIOStreamStop_t* p = &pStopList)
            {
                for (int i = 0; i < iCount; i++)
                {
                    Subdevice s;
                    int err = Find(p[i].iDevice, p[i].iSubdevice, out s);
                    if (err == ME_ERRNO_SUCCESS && !s.Running)
                        err = ME_ERRNO_NOT_CONFIGURED;
                    if (err == ME_ERRNO_SUCCESS)
                    {
                        s.Running = false;
                        Log("stream stop device {0} subdevice {1} samples {2}", p[i].iDevice, p[i].iSubdevice, s.StreamSamples);
                    }
                    p[i].iErrno = err;
                    if (result == ME_ERRNO_SUCCESS)
                        result = err;
                }
            }
            return result;
        }

        public static unsafe int meIOStreamRead(int iDevice, int iSubdevice, int iReadMode, out int piValues, ref int piCount, int iFlags)
        {
            piValues = 0;
            Subdevice s;
            int err = Find(iDevice, iSubdevice, out s);
            if (err != ME_ERRNO_SUCCESS)
                return err;
            if (s.Type != ME_TYPE_AI)
                return ME_ERRNO_INVALID_TYPE;
            if (!s.Running)
                return ME_ERRNO_NOT_CONFIGURED;
            if (piCount < 0)
                return ME_ERRNO_INVALID_VALUE;
            fixed (int* p = &piValues)
            {
                for (int i = 0; i < piCount; i++)
                {
                    int entry = (int)(s.StreamSamples++ % s.StreamChannels.Length);
                    p[i] = s.Ranges[s.StreamRanges[entry]].Digital(s.NextVoltage(s.StreamChannels[entry]));
                }
            }
            // The samples are there only once their scans have been made at the configured rate.
            double due = (s.StreamSamples / s.StreamChannels.Length) / s.StreamRate;
            int wait = (int)((due - s.StreamClock.Elapsed.TotalSeconds) * 1000);
            if (wait > 0)
                Thread.Sleep(wait);
            return ME_ERRNO_SUCCESS;
        }

        public static unsafe int meIOStreamWrite(int iDevice, int iSubdevice, int iWriteMode, ref int piValues, ref int piCount, int iFlags)
        {
            Subdevice s;
            int err = Find(iDevice, iSubdevice, out s);
            if (err != ME_ERRNO_SUCCESS)
                return err;
            if (s.Type != ME_TYPE_AO)
                return ME_ERRNO_INVALID_TYPE;
            if (s.StreamChannels == null)
                return ME_ERRNO_NOT_CONFIGURED;
            if (piCount < 0)
                return ME_ERRNO_INVALID_VALUE;
            fixed (int* p = &piValues)
            {
                for (int i = 0; i < piCount; i++)
                {
                    if (p[i] < 0 || p[i] > s.Ranges[s.StreamRanges[(s.StreamSamples + i) % s.StreamChannels.Length]].MaxData)
                        return ME_ERRNO_INVALID_VALUE;
                }
            }
            // The values are only range-checked against each channel's range and counted in
            // StreamSamples; unlike the real library, which queues them for output by the analog
            // output stream, this stub neither outputs nor logs them.
            s.StreamSamples += piCount;
            return ME_ERRNO_SUCCESS;
        }

        // ---- External interrupts ----

        public static int meIOIrqSetCallback(int iDevice, int iSubdevice, meIOIrqCB_t pCallback, IntPtr pCallbackContext, int iFlags)
        {
            Subdevice s;
            int err = Find(iDevice, iSubdevice, out s);
            if (err != ME_ERRNO_SUCCESS)
                return err;
            if (s.Type != ME_TYPE_EXT_IRQ)
                return ME_ERRNO_INVALID_TYPE;
            s.IrqCallback = pCallback;
            s.IrqContext = pCallbackContext;
            return ME_ERRNO_SUCCESS;
        }

        public static int meIOIrqStart(int iDevice, int iSubdevice, int iChannel, int iIrqSource, int iIrqEdge, int iIrqArg, int iFlags)
        {
            Subdevice s;
            int err = Find(iDevice, iSubdevice, iChannel, out s);
            if (err != ME_ERRNO_SUCCESS)
                return err;
            if (s.Type != ME_TYPE_EXT_IRQ)
                return ME_ERRNO_INVALID_TYPE;
            if (s.IrqThread != null)
                return ME_ERRNO_SUBDEVICE_BUSY;
            // The edge must be one the sub-device reports in its caps: rising 1, falling 2, any 4.
            int capsBit = iIrqEdge == ME_IRQ_EDGE_RISING ? 1 : iIrqEdge == ME_IRQ_EDGE_FALLING ? 2 : iIrqEdge == ME_IRQ_EDGE_ANY ? 4 : 0;
            if ((s.Caps & capsBit) == 0)
                return ME_ERRNO_INVALID_VALUE;
            ManualResetEvent stop = new ManualResetEvent(false);
            meIOIrqCB_t callback = s.IrqCallback;
            IntPtr context = s.IrqContext;
            int[] levels = s.Levels;
            int stepMs = (int)(s.LevelStep * 1000);
            s.IrqStop = stop;
            s.IrqThread = new Thread(() =>
            {
                int count = 0;
                for (int i = 1; i < levels.Length && !stop.WaitOne(stepMs); i++)
                {
                    if (levels[i] == levels[i - 1])
                        continue;
                    bool rising = levels[i] > levels[i - 1];
                    if (iIrqEdge == ME_IRQ_EDGE_ANY || rising == (iIrqEdge == ME_IRQ_EDGE_RISING))
                    {
                        count++;
                        if (callback != null)
                            callback(iDevice, iSubdevice, iChannel, count, levels[i], context, ME_ERRNO_SUCCESS);
                    }
                }
            });
            s.IrqThread.IsBackground = true;
            s.IrqThread.Start();
            return ME_ERRNO_SUCCESS;
        }

        public static int meIOIrqStop(int iDevice, int iSubdevice, int iChannel, int iFlags)
        {
            Subdevice s;
            int err = Find(iDevice, iSubdevice, iChannel, out s);
            if (err != ME_ERRNO_SUCCESS)
                return err;
            if (s.IrqThread == null)
                return ME_ERRNO_NOT_CONFIGURED;
            StopIrq(s);
            return ME_ERRNO_SUCCESS;
        }

        static void StopIrq(Subdevice s)
        {
            if (s.IrqThread == null)
                return;
            s.IrqStop.Set();
            s.IrqThread.Join();
            s.IrqThread = null;
        }

        // ---- PWM on three 8254 counters ----

        public static int meUtilityPWMStart(int iDevice, int iSubdevice1, int iSubdevice2, int iSubdevice3, int iRef, int iPrescaler, int iDutyCycle, int iFlags)
        {
            int[] indexes = { iSubdevice1, iSubdevice2, iSubdevice3 };
            Subdevice[] counters = new Subdevice[3];
            for (int i = 0; i < 3; i++)
            {
                int err = Find(iDevice, indexes[i], out counters[i]);
                if (err != ME_ERRNO_SUCCESS)
                    return err;
                if (counters[i].Type != ME_TYPE_CTR || counters[i].Subtype != ME_SUBTYPE_CTR_8254)
                    return ME_ERRNO_INVALID_TYPE;
                if (counters[i].PwmFirst != null)
                    return ME_ERRNO_SUBDEVICE_BUSY;
            }
            if (counters.Distinct().Count() != 3)
                return ME_ERRNO_INVALID_SUBDEVICE;
            // An 8254 counter divides by 2 at the least, and the duty cycle is a whole percentage
            // strictly between 0 and 100.
            if (iRef < ME_REF_CTR_EXTERNAL || iRef > ME_REF_CTR_PREVIOUS || iPrescaler < 2 || iPrescaler > 65535 || iDutyCycle < 1 || iDutyCycle > 99)
                return ME_ERRNO_INVALID_VALUE;
            foreach (Subdevice c in counters)
                c.PwmFirst = counters[0];
            Log("pwm start device {0} subdevices {1} {2} {3} ref 0x{4:X} prescaler {5} duty {6}% flags 0x{7:X}",
                iDevice, iSubdevice1, iSubdevice2, iSubdevice3, iRef, iPrescaler, iDutyCycle, iFlags);
            return ME_ERRNO_SUCCESS;
        }

        public static int meUtilityPWMStop(int iDevice, int iSubdevice1)
        {
            Subdevice s;
            int err = Find(iDevice, iSubdevice1, out s);
            if (err != ME_ERRNO_SUCCESS)
                return err;
            if (s.PwmFirst != s)
                return ME_ERRNO_NOT_CONFIGURED;
            foreach (Subdevice c in s.Device.Subdevices.Where(c => c.PwmFirst == s))
                c.PwmFirst = null;
            Log("pwm stop device {0} subdevice {1}", iDevice, iSubdevice1);
            return ME_ERRNO_SUCCESS;
        }

        // ---- Resets ----

        public static int meIOResetDevice(int iDevice, int iFlags)
        {
            Device d;
            int err = Find(iDevice, out d);
            if (err != ME_ERRNO_SUCCESS)
                return err;
            foreach (Subdevice s in d.Subdevices)
                Reset(s);
            Log("reset device {0}", iDevice);
            return ME_ERRNO_SUCCESS;
        }

        public static int meIOResetSubdevice(int iDevice, int iSubdevice, int iFlags)
        {
            Subdevice s;
            int err = Find(iDevice, iSubdevice, out s);
            if (err != ME_ERRNO_SUCCESS)
                return err;
            Reset(s);
            Log("reset device {0} subdevice {1}", iDevice, iSubdevice);
            return ME_ERRNO_SUCCESS;
        }

        static void Reset(Subdevice s)
        {
            StopIrq(s);
            s.IrqCallback = null;
            s.Config.Clear();
            s.Values.Clear();
            s.TotalTicks.Clear();
            s.FirstPhaseTicks.Clear();
            s.StreamChannels = null;
            s.Running = false;
            s.PwmFirst = null;
        }

        // ---- Helpers ----

        static int Find(int device, out Device d)
        {
            d = null;
            if (devices == null)
                return ME_ERRNO_NOT_OPEN;
            if (device < 0 || device >= devices.Count)
                return ME_ERRNO_INVALID_DEVICE;
            d = devices[device];
            return ME_ERRNO_SUCCESS;
        }

        static int Find(int device, int subdevice, out Subdevice s)
        {
            Device d;
            int err = Find(device, out d);
            s = null;
            if (err != ME_ERRNO_SUCCESS)
                return err;
            if (subdevice < 0 || subdevice >= d.Subdevices.Count)
                return ME_ERRNO_INVALID_SUBDEVICE;
            s = d.Subdevices[subdevice];
            return ME_ERRNO_SUCCESS;
        }

        static int Find(int device, int subdevice, int channel, out Subdevice s)
        {
            int err = Find(device, subdevice, out s);
            if (err == ME_ERRNO_SUCCESS && (channel < 0 || channel >= s.Channels))
                err = ME_ERRNO_INVALID_CHANNEL;
            return err;
        }

        static void Fill(StringBuilder buffer, string text, int count)
        {
            buffer.Clear();
            buffer.Append(text, 0, Math.Max(0, Math.Min(text.Length, count - 1)));
        }

        static void Log(string format, params object[] args)
        {
            string path = Environment.GetEnvironmentVariable("DEVICE_LOG");
            if (!string.IsNullOrEmpty(path))
                File.AppendAllText(path, string.Format(CultureInfo.InvariantCulture, format, args) + "\n");
        }

        internal class Range
        {
            public int Unit;
            public double Min;
            public double Max;
            public int MaxData;

            public int Digital(double physical)
            {
                return meIDS.Digital(Min, Max, MaxData, physical);
            }
        }

        internal class Device
        {
            public string Name = "";
            public string Description = "";
            public string DriverName = "";
            public int DriverVersion;
            public int[] Info = new int[8];
            public double TimerBase = 1;
            public List<Subdevice> Subdevices = new List<Subdevice>();
        }

        internal class Subdevice
        {
            public Device Device;
            public int Type, Subtype, Channels, Caps;
            public List<Range> Ranges = new List<Range>();
            // Inputs the device sees: voltages per channel, taken in turn; FI period and first phase
            // per channel; the level sequence on an external-interrupt input and its step time.
            public Dictionary<int, double[]> Voltages = new Dictionary<int, double[]>();
            public Dictionary<int, int> NextSample = new Dictionary<int, int>();
            public Dictionary<int, double[]> Signals = new Dictionary<int, double[]>();
            public int[] Levels = new int[0];
            public double LevelStep;
            // State the calls leave behind.
            public Dictionary<int, int> Config = new Dictionary<int, int>();
            public Dictionary<int, int> Values = new Dictionary<int, int>();
            public Dictionary<int, int> TotalTicks = new Dictionary<int, int>();
            public Dictionary<int, int> FirstPhaseTicks = new Dictionary<int, int>();
            public int[] StreamChannels, StreamRanges;
            public double StreamRate;
            // Samples delivered by an input stream, or taken into the queue of an output stream.
            public long StreamSamples;
            public bool Running;
            public Stopwatch StreamClock;
            public meIOIrqCB_t IrqCallback;
            public IntPtr IrqContext;
            public Thread IrqThread;
            public ManualResetEvent IrqStop;
            public Subdevice PwmFirst;

            public double NextVoltage(int channel)
            {
                double[] list;
                if (!Voltages.TryGetValue(channel, out list) || list.Length == 0)
                    return 0;
                int next;
                NextSample.TryGetValue(channel, out next);
                NextSample[channel] = next + 1;
                return list[next % list.Length];
            }
        }

        /// <summary>
        /// Reads the plain-text device description; the format is in README.md.
        /// </summary>
        internal static class Description
        {
            public static List<Device> Read(string path)
            {
                List<Device> list = new List<Device>();
                Device d = null;
                Subdevice s = null;
                foreach (string raw in File.ReadAllLines(path))
                {
                    string line = raw.Split('#')[0].Trim();
                    if (line.Length == 0)
                        continue;
                    string[] w = line.Split((char[])null, StringSplitOptions.RemoveEmptyEntries);
                    string text = line.Substring(w[0].Length).Trim();
                    switch (w[0])
                    {
                        case "device": list.Add(d = new Device { Name = text }); s = null; break;
                        case "description": d.Description = text; break;
                        case "driver": d.DriverName = text; break;
                        case "driver_version": d.DriverVersion = Int(w[1]); break;
                        case "info": d.Info = w.Skip(1).Select(Int).ToArray(); Array.Resize(ref d.Info, 8); break;
                        case "timer_base": d.TimerBase = Number(w[1]); break;
                        case "subdevice":
                            d.Subdevices.Add(s = new Subdevice { Device = d, Type = Int(w[1]), Subtype = Int(w[2]), Channels = Int(w[3]), Caps = Int(w[4]) });
                            break;
                        case "range": s.Ranges.Add(new Range { Unit = Int(w[1]), Min = Number(w[2]), Max = Number(w[3]), MaxData = Int(w[4]) }); break;
                        case "voltages": s.Voltages[Int(w[1])] = w.Skip(2).Select(Number).ToArray(); break;
                        case "signal": s.Signals[Int(w[1])] = new[] { Number(w[2]), Number(w[3]) }; break;
                        case "levels": s.LevelStep = Number(w[1]); s.Levels = w.Skip(2).Select(Int).ToArray(); break;
                        default: throw new FormatException("Unknown keyword: " + w[0]);
                    }
                }
                return list;
            }

            static int Int(string word)
            {
                return word.StartsWith("0x", StringComparison.OrdinalIgnoreCase)
                    ? Convert.ToInt32(word.Substring(2), 16)
                    : int.Parse(word, CultureInfo.InvariantCulture);
            }

            static double Number(string word)
            {
                return double.Parse(word, CultureInfo.InvariantCulture);
            }
        }
    }
}
