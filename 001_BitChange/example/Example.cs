using System;

namespace BitChange
{
    /// <summary>
    /// Short example of the helper classes: a sub-device for each of a few channel counts, each put
    /// into a combo box item, printed with the item's label and value and the sub-device's
    /// single-config flag.
    /// </summary>
    static class Example
    {
        static void Main()
        {
            int[] channelCounts = { 1, 8, 16, 24, 32, 4 };
            for (int i = 0; i < channelCounts.Length; i++)
            {
                BitChSubdevice subdevice = new BitChSubdevice("Device 0", 0, i, channelCounts[i], 0);
                ComboBoxItem item = new ComboBoxItem(subdevice.deviceName + ", Sub-device " + i + ", Channels " + channelCounts[i], subdevice.subdevIndex);
                Console.WriteLine("{0}  value: {1}  flag: 0x{2:X}", item, item.GetValue, subdevice.singleConfigFlag);
            }
        }
    }
}
