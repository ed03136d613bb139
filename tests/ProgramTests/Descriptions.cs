namespace ProgramTests
{
    /// <summary>Device descriptions the tests write: a plugged-in board and one that is not.</summary>
    static class Descriptions
    {
        public const string Plugged = "device Test Board\ndescription Board for the tests\ndriver testdrv\ndriver_version 0x01020304\n"
            + "info 1 2 3 4 5 6 7 0x1B0001\ntimer_base 1000000\n";
        public const string Unplugged = "device Spare Board\ndescription Board that is not plugged in\ndriver testdrv\ndriver_version 0x01020304\n"
            + "info 1 2 3 4 5 6 7 0x1B0002\ntimer_base 1000000\n";
    }
}
