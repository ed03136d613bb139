/*
 * Drives the C# Single Write Frequency window in process. Each test writes a device description to
 * a temporary file, points DEVICE_DESCRIPTION at it and DEVICE_LOG at a log file, opens the form,
 * then sets controls and clicks buttons as a user would. Click returns the info box text after
 * each click, and Log reads what the device layer recorded. xUnit builds a new instance per test
 * and calls Dispose afterwards, which closes the form and deletes both files.
 */
using System;
using System.IO;
using System.Windows.Forms;
using Single_Write_Frequency;
using Xunit;
using static ProgramTests.Descriptions;

namespace ProgramTests
{
    /// <summary>
    /// The C# Single Write Frequency window, driven in process as its user drives it (needs an X
    /// display).
    /// </summary>
    public class FormMainTests : IDisposable
    {
        /// <summary>
        /// Two Frequency-Out subdevices on the plugged board, the first with fourth field 16 and
        /// the second with 0, plus one on the unplugged board that must not be counted.
        /// </summary>
        const string FoDevices = Plugged + "subdevice 0x180009 0x190004 2 16\nsubdevice 0x180009 0x190004 1 0\n"
            + Unplugged + "subdevice 0x180009 0x190004 2 16\n";
        readonly string descriptionFile = Path.GetTempFileName();
        readonly string logFile = Path.GetTempFileName();
        FormMain form;

        FormMain Open(string description)
        {
            File.WriteAllText(descriptionFile, description);
            // Deleting the log makes Log read empty until the device records something, so each
            // test sees only its own calls.
            File.Delete(logFile);
            Environment.SetEnvironmentVariable("DEVICE_DESCRIPTION", descriptionFile);
            Environment.SetEnvironmentVariable("DEVICE_LOG", logFile);
            form = new FormMain();
            form.Show();
            // DoEvents processes the messages queued by Show before the test reads or changes
            // controls.
            Application.DoEvents();
            return form;
        }

        T Get<T>(string name) where T : Control
        {
            // Find searches nested controls too; a missing name leaves an empty array, and
            // indexing it throws.
            return (T)form.Controls.Find(name, true)[0];
        }

        string Click(string button)
        {
            Get<Button>(button).PerformClick();
            Application.DoEvents();
            // Carriage returns are dropped so the expected text can use plain \n line ends.
            return Get<TextBox>("textBoxInfo").Text.Replace("\r", "");
        }

        string Log
        {
            get { return File.Exists(logFile) ? File.ReadAllText(logFile) : ""; }
        }

        public void Dispose()
        {
            if (form != null && !form.IsDisposed)
                form.Close();
            File.Delete(descriptionFile);
            File.Delete(logFile);
        }

        [Fact]
        public void WritesTicksOfTheTimesAndReadsThemBack()
        {
            Open(FoDevices);
            string text = Get<TextBox>("textBoxInfo").Text.Replace("\r", "");
            Assert.Contains("Device 1 not plugged in\nNumber of Frequency-Out subdevices found: 2\n"
                + "Test Board,  Device 0,  Subdevice 0,  Type: ME_TYPE_FO,  Channels: 2\n"
                + "Test Board,  Device 0,  Subdevice 1,  Type: ME_TYPE_FO,  Channels: 1\n", text);
            Get<ComboBox>("coBoxChannel").SelectedIndex = 1;
            // ToString writes the numbers in the current culture's format, as the expected text at
            // the write does through string.Format.
            Get<TextBox>("txtBoxTotalTime").Text = 0.5.ToString();
            Get<TextBox>("txtBoxFirstPhase").Text = 0.2000004.ToString();
            text = Click("btnWriteData");
            // 0.5 s on the 1000000 timer base is 500000 ticks and 1 / 0.5 = 2 Hz; 0.2000004 s
            // gives 200000.4, stored as 200000 and shown as 0.2.
            Assert.Contains("01 Write to Test Board,  Device: 0,  Subdevice: 0,  Channel: 1\n"
                + string.Format("  Total time: {0} sec, frequency: 2 Hz,  Ticks: 500000\n  First phase time: {1} sec,  Ticks: 200000\n", 0.5, 0.2), text);
            Assert.Equal("write device 0 subdevice 0 channel 1 total ticks 500000 flags 0x600\nwrite device 0 subdevice 0 channel 1 first phase ticks 200000 flags 0x800\n", Log);
            text = Click("btnReadData");
            Assert.EndsWith("02 Read from Test Board,  Device: 0,  Subdevice: 0,  Channel: 1\n  Ticks total: 500000\n  Ticks first phase: 200000\n", text);
            text = Click("btnResetSubdev");
            Assert.EndsWith("Reset Device 0, Subdevice 0\n", text);
            Assert.EndsWith("reset device 0 subdevice 0\n", Log);
            text = Click("btnReadData");
            // After the subdevice reset, both tick values read back as 0.
            Assert.EndsWith("03 Read from Test Board,  Device: 0,  Subdevice: 0,  Channel: 1\n  Ticks total: 0\n  Ticks first phase: 0\n", text);
            // The write mode, not the FO configuration, sets the non-blocking flag.
            Get<RadioButton>("rBtnWriteModeSynchronous").Checked = true;
            Click("btnWriteData");
            Assert.EndsWith("total ticks 500000 flags 0x610\nwrite device 0 subdevice 0 channel 1 first phase ticks 200000 flags 0x810\n", Log);
        }

        [Fact]
        public void SetConfigTakesThePortChoiceOnlyFromASubdeviceThatCanSetIt()
        {
            Open(FoDevices);
            ComboBox ports = Get<ComboBox>("coBoxPortConfiguration");
            Assert.True(ports.Enabled);
            // Index 1 of the port list on subdevice 0 is logged as port 0x1E0003.
            ports.SelectedIndex = 1;
            Get<RadioButton>("rBtnSynchronousOutput").Checked = true;
            Assert.EndsWith("Set config: Device 0, Subdevice 0, Channel 0, Synchronous output\n", Click("btnSetConfig"));
            Get<ComboBox>("coBoxSubDevs").SelectedIndex = 1;
            // Subdevice 1 disables the port list, and its config logs 0x1E0002 even though index 1
            // is still selected.
            Assert.False(ports.Enabled);
            Get<RadioButton>("rBtnImmediateOutput").Checked = true;
            Assert.EndsWith("Set config: Device 0, Subdevice 1, Channel 0, Immediate output\n", Click("btnSetConfig"));
            Assert.Equal("config device 0 subdevice 0 channel 0 port 0x1E0003 output 0x70002\n"
                + "config device 0 subdevice 1 channel 0 port 0x1E0002 output 0x70001\n", Log);
        }

        [Fact]
        public void WriteShowsTimesThatAreNoNumberOrThatTheDeviceRefuses()
        {
            Open(FoDevices);
            string message = null;
            // The expected text takes its message from the same FormatException, so it matches
            // under any UI language.
            try { double.Parse("abc"); } catch (FormatException e) { message = e.Message; }
            Get<TextBox>("txtBoxTotalTime").Text = "abc";
            Assert.EndsWith("Write Data\nError: " + message, Click("btnWriteData"));
            Get<TextBox>("txtBoxTotalTime").Text = "-1";
            // -1 parses but the write is refused with error 6; the empty log shows neither failed
            // write reached it.
            Assert.EndsWith("Write Data\nError: 6\nErrorMessage: Invalid value\n", Click("btnWriteData"));
            Assert.Equal("", Log);
        }

        [Fact]
        public void ClearInfoAndCloseWork()
        {
            Open(FoDevices);
            Click("btnWriteData");
            Assert.Equal("", Click("btnClearHwInfo"));
            Assert.StartsWith("\nWrite Data\n01 Write to", Click("btnWriteData"));
            Form about = null;
            Timer timer = new Timer { Interval = 100 };
            // The timer looks for an open form other than the main one, stops itself and presses
            // that form's OK button, so the About box opened by the click gets closed and the
            // click can return.
            timer.Tick += (sender, e) =>
            {
                foreach (Form open in Application.OpenForms)
                    if (open != form)
                        about = open;
                if (about != null)
                {
                    timer.Stop();
                    ((Button)about.Controls.Find("btnOK", true)[0]).PerformClick();
                }
            };
            timer.Start();
            Click("btnAbout");
            Assert.Equal("AboutBox1", about.Name);
            Get<Button>("btnClose").PerformClick();
            Application.DoEvents();
            Assert.True(form.IsDisposed);
            int devices;
            // The test expects the device query to fail with a non-zero code once the window is
            // closed.
            Assert.NotEqual(0, meIDS_CS.meIDS.meQueryNumberDevices(out devices));
        }

        [Fact]
        public void WithoutFoSubdevicesTheButtonsStayDisabled()
        {
            // The plugged board has no Frequency-Out subdevice and the unplugged board's is
            // skipped, so none are found.
            Open(Plugged + "subdevice 0x180002 0x190004 8 0\n" + Unplugged + "subdevice 0x180009 0x190004 2 16\n");
            Assert.EndsWith("No Frequency-Out subdevices found.\n", Get<TextBox>("textBoxInfo").Text.Replace("\r", ""));
            Assert.False(Get<Button>("btnWriteData").Enabled);
            Assert.False(Get<Button>("btnReadData").Enabled);
        }
    }
}
