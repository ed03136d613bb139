// Stand-in for the driver library's enumerations: only the members that the programs name.
namespace meIDS_CS
{
    public enum meiDrvrType { ME_DRIVER_TYPE_INITIAL = 0x1B0001 }
    public enum meiSubdevType { ME_TYPE_AI_SIMULTANEOUS = 0x180002 }
    public enum meiSubdevSubtype { ME_SUBTYPE_STREAMING = 0x190002 }
    public enum meiError { ME_ERRNO_SUCCESS = 0 }
    public enum meiTimer { ME_TIMER_ACQ_START = 0xA0001, ME_TIMER_SCAN_START = 0xA0002, ME_TIMER_CONV_START = 0xA0003 }
    public enum meiIOStreamTimeToTicksFlags { ME_IO_STREAM_TIME_TO_TICKS_FLAG_DEFAULT = 0 }
    public enum meiIOStreamFrequencyToTicksFlags { ME_IO_STREAM_FREQUENCY_TO_TICKS_FLAG_DEFAULT = 0 }
    public enum meiIOStreamRead { ME_IO_STREAM_READ_MODE_CONTINUOUS = 0x100002 }
}

namespace meIDS_CS.lib
{
    public enum meiIORef { ME_REF_AI_GROUND = 0x50001 }
    public enum meiIOStreamConfigFlags { ME_IO_STREAM_CONFIG_FLAG_DEFAULT = 0 }
    public enum meiIOStreamTrigType { ME_IO_STREAM_TRIG_TYPE_DELAYED_SOFTWARE = 0x80002, ME_IO_STREAM_TRIG_TYPE_TIMER = 0x80009 }
    public enum meiIOStreamTrigChan { ME_IO_STREAM_TRIG_CHAN_TIMER = 0x70002 }
    public enum meiIOStreamTrigFlags { ME_IO_STREAM_TRIG_FLAG_DEFAULT = 0 }
    public enum meiIOStreamStartMode { ME_IO_STREAM_START_MODE_BLOCKING = 0x120002 }
    public enum meiIOStreamStartStopFlags { ME_IO_STREAM_START_STOP_FLAG_DEFAULT = 0 }
    public enum meiIOStreamReadFlags { ME_IO_STREAM_READ_FLAG_DEFAULT = 0 }
    public enum meiIOStreamStopMode { ME_IO_STREAM_STOP_MODE_IMMEDIATE_NO_FLUSH = 0x130002 }
}
