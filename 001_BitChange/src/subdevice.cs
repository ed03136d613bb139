/*
 * Records the indices, channel count and capability value of one subdevice and derives a flag
 * value from the channel count, while ComboBoxItem pairs a display string with an integer for list
 * controls. The two classes share no state.
 */
namespace BitChange
{
    class BitChSubdevice
    {
        public string   deviceName;
        public int      deviceIndex;
        public int      subdevIndex;
        public int      numOfChannels;
        public int      subdevCaps;
        public int      singleConfigFlag;
        public int      timeout;

        /// <summary>
        /// Like timeout, this is not set by the constructor, so it stays zero until other code
        /// assigns it.
        /// </summary>
        public int      meErrorCode;


        public BitChSubdevice(string DeviceName,
                              int DeviceIndex,
                              int SubdevIndex,
                              int NumOfChannels,
                              int Capabilities)
        {
            deviceName = DeviceName;
            deviceIndex = DeviceIndex;
            subdevIndex = SubdevIndex;
            numOfChannels = NumOfChannels;
            subdevCaps = Capabilities;
            
            // Only counts of 1, 8, 16, 24 or 32 get a single-bit flag, with 24 and 32 both giving
            // 0x0008; any other count, such as 4, gives -1.
            switch (NumOfChannels)
            {
                case 1:
                    singleConfigFlag = 0x0001;
                    break;
                case 8:
                    singleConfigFlag = 0x0002;
                    break;
                case 16:
                    singleConfigFlag = 0x0004;
                    break;
                case 24:
                    singleConfigFlag = 0x0008;
                    break;
                case 32:
                    singleConfigFlag = 0x0008;
                    break;
                default:
                    singleConfigFlag = -1;
                    break;
            }
        }
    }

    public class ComboBoxItem
    {
        string dispValue;
        int val;

        public ComboBoxItem(string displayValue,
                             int value)
        {
            this.dispValue = displayValue;
            this.val = value;
        }

        /// <summary>
        /// List controls that call ToString show this text, while GetValue returns the paired
        /// integer.
        /// </summary>
        public override string ToString()
        {
            return this.dispValue;
        }

        public int GetValue
        {
            get
            {
                return this.val;
            }
        }
    }
}
