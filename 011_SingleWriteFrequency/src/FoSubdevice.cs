/*
 * Holds one subdevice's device name, device and subdevice indices, channel count and capability
 * value in public fields that the constructor sets once.
 */
namespace Single_Write_Frequency
{
    class FoSubdevice
    {

            public string deviceName;
            public int deviceIndex;
            public int subdevIndex;
            public int numOfChannels;
            /// <summary>
            /// Kept as a raw integer, and nothing here interprets its value.
            /// </summary>
            public int subdeviceCaps;

            public FoSubdevice(string DeviceName, int DeviceIndex, int SubdevIndex, int NumOfChannels, int SubdeviceCaps)
            {
                deviceName = DeviceName;
                deviceIndex = DeviceIndex;
                subdevIndex = SubdevIndex;
                numOfChannels = NumOfChannels;
                subdeviceCaps = SubdeviceCaps;
            }
    }
}
