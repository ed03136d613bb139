/*
 * Checks the single-config flag a BitChSubdevice derives from its channel count: 1, 8 and 16 give
 * 0x1, 0x2 and 0x4, 24 and 32 give 0x8, and 4 and 0 give -1.
 */
using BitChange;
using Xunit;

namespace ProgramTests
{
    public class BitChangeTests
    {
        [Theory]
        [InlineData(1, 0x1)]
        [InlineData(8, 0x2)]
        [InlineData(16, 0x4)]
        [InlineData(24, 0x8)]
        [InlineData(32, 0x8)]
        [InlineData(4, -1)]
        [InlineData(0, -1)]
        public void SingleConfigFlagFollowsTheChannelCount(int channels, int flag)
        {
            Assert.Equal(flag, new BitChSubdevice("Device", 0, 0, channels, 0).singleConfigFlag);
        }
    }
}
