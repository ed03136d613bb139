/*
 * Runs the console sample programs against a written device description and checks what they print
 * and what the device log records. Run.Piped hands a program all of its keystrokes at once and
 * checks the finished text. A Run instance answers prompt by prompt, in some steps waiting for a
 * prompt's second or third appearance after an answer was refused. Each description mixes
 * plugged-in and unplugged boards, so the tests show which devices each program takes and which it
 * passes over.
 */
using Xunit;
using static ProgramTests.Descriptions;

namespace ProgramTests
{
    public class ConsoleTests
    {
        /// <summary>
        /// The ESC character, which ends the interrupt monitoring, the stream read and the stream
        /// output loops below.
        /// </summary>
        const string Escape = "\u001b";

        [Fact]
        public void SystemInfoListsEveryDeviceWithItsSubdevices()
        {
            string log;
            string text = Run.Piped("TestConsole_meIDSSystemInfo_CS",
                Plugged + "subdevice 0x180002 0x190004 8 0\n" + Unplugged + "subdevice 0x180001 0x190004 2 0\n", "", out log);
            Assert.Contains("Library version: 2.1.0.0\nMain meIDS version: 2.1.0.3\nNumber of Devices: 2\n", text);
            Assert.Contains("\nDevice: 0 - Plugged in\n", text);
            // An unplugged board is still listed, marked with a leading '!', and its subdevices
            // are printed too, as the Spare Board lines below show.
            Assert.Contains("\n! Device: 1 - NOT plugged in\n", text);
            Assert.Contains("    Device name: Test Board\n    Device description: Board for the tests\n    Device meIDS name: testdrv\n"
                + "    Device meIDS version: : 1.2.3.4\n    Number of Subdevices: 1\n", text);
            Assert.Contains("        Subdevice type:     0x180002\n        Subdevice subtype:  0x190004\n        Number of channels: 8\n", text);
            Assert.Contains("    Device name: Spare Board\n", text);
            Assert.Contains("        Subdevice type:     0x180001\n        Subdevice subtype:  0x190004\n        Number of channels: 2\n", text);
            Assert.EndsWith("Press any key to terminate\n\n", text);
        }

        [Fact]
        public void PrologReportsNoDevicesAndAnUnreadableDescription()
        {
            string log;
            Assert.Contains("****    No ME-IDS devices found in system    ****", Run.Piped("TestConsole_meIDSSystemInfo_CS", "", "", out log));
            // A subdevice line without its other fields makes opening fail with error 12, and the
            // program stops before printing the device count.
            string text = Run.Piped("TestConsole_meIDSSystemInfo_CS", "device Board\nsubdevice 0x180002\n", "", out log);
            Assert.Contains("****    Open - Error: 12    ****", text);
            Assert.DoesNotContain("Number of Devices", text);
        }

        [Fact]
        public void ResetDeviceResetsEveryDevice()
        {
            string log;
            string text = Run.Piped("TestConsole_meIOResetDevice_CS",
                Plugged + "subdevice 0x180001 0x190004 2 0\n" + Unplugged + "subdevice 0x180001 0x190004 2 0\n", "", out log);
            Assert.Contains("All ME-iDS devices reset", text);
            // Unlike the other parts, reset also covers the unplugged device 1, once per device in
            // device order.
            Assert.Equal("reset device 0\nreset device 1\n", log);
        }

        // Every part looks only at plugged-in devices: the unplugged board has all it looks for.
        [Theory]
        [InlineData("TestConsole_meIOExtIrqCallback_CS", "****    No AI sub-devices found in system    ****")]
        [InlineData("TestConsole_meIOSingleWriteAnalog_CS", "****    No AO sub-devices found in system    ****")]
        [InlineData("TestConsole_meIOStreamRead_CS", "****   No AI-Streaming sub-device found in system    ****")]
        [InlineData("TestConsole_meIOStreamWriteAnalog_CS", "****    No AO-Streaming sub-devices found in system    ****")]
        [InlineData("TestConsole_meUtilityPWM_CS", "****    No device for PWM found in system    ****")]
        public void PartsWithoutTheirSubdevicesOnAPluggedInDeviceSaySo(string program, string message)
        {
            // The plugged board offers one 0x180002 subdevice of subtype 0x190004, which the
            // stream-read test shows is passed over, and only two 0x180006 subdevices where the
            // PWM test finds three on its device.
            string description = Plugged + "subdevice 0x180002 0x190004 8 0\nsubdevice 0x180006 0x190003 1 0\nsubdevice 0x180006 0x190003 1 0\n"
                + Unplugged + "subdevice 0x180001 0x190004 2 0\nsubdevice 0x180001 0x190002 1 0\nsubdevice 0x180002 0x190002 1 0\n"
                + "subdevice 0x180007 0x190004 1 7\nsubdevice 0x180006 0x190003 1 0\nsubdevice 0x180006 0x190003 1 0\nsubdevice 0x180006 0x190003 1 0\n";
            string log;
            Assert.Contains(message, Run.Piped(program, description, "", out log));
        }

        [Fact]
        public void ExtIrqReportsEachEdgeOfTheChosenKind()
        {
            // The fourth subdevice field is 1 on the first IRQ subdevice and 7 on the second, and
            // the listing shows one supported edge kind for the first and three for the second;
            // the unplugged board's subdevice is left out of the count of 2.
            string description = Plugged + "subdevice 0x180007 0x190004 1 1\nsubdevice 0x180007 0x190004 1 7\nlevels 0.05 0 1 0 1 0\n"
                + Unplugged + "subdevice 0x180007 0x190004 1 7\n";
            using (Run run = new Run("TestConsole_meIOExtIrqCallback_CS", description, true))
            {
                run.WaitFor("Press any key to continue");
                Assert.Contains("2 External IRQ sub-devices found in System\n\n1.   Device: 0  Sub-device: 0 Supports Rising edge\n"
                    + "2.   Device: 0  Sub-device: 1 Supports Rising edge, Falling edge, Any edge\n", run.Output);
                run.Send("x");
                // 7 is outside 1 - 2, so the menu is printed again and the test waits for its
                // second appearance.
                run.WaitFor("Your choice (1 - 2)");
                run.Send("7\r");
                run.WaitFor("Your choice (1 - 2)", 2);
                run.Send("2\r");
                run.WaitFor("Your choice (1 - 3)");
                run.Send("1\r");
                run.WaitFor("Press any key to start monitoring");
                Assert.Contains("Ready to monitor Rising edge on Device: 0, Subdevice: 1", run.Output);
                run.Send("x");
                run.WaitFor("Interrupt: IRQ Count: 2  Value: 1\n");
                // The pause gives any further interrupt, such as one for a falling edge, time to
                // be printed, so the count of exactly 2 below shows only rising edges were
                // reported.
                System.Threading.Thread.Sleep(300);
                run.Send(Escape);
                run.WaitFor("Stopped monitoring interrupts");
                Assert.Equal(2, Run.Occurrences(run.Output, "Interrupt: "));
                run.Send("x");
                run.WaitFor("Your choice (1 - 2)", 3);
                run.Send("\r");
                run.WaitFor("Program completed successfully");
                run.Send("x");
                run.Finish();
            }
        }

        [Fact]
        public void SingleWriteAnalogOutputsValuesInsideTheChosenRange()
        {
            // Subdevice 1 of the plugged board has four channels and two ranges, the second
            // printed as 0.00 - 0.02 Ampere; the unplugged board's subdevice is not offered, so
            // the menu has two entries.
            string description = Plugged + "subdevice 0x180001 0x190004 2 0\nrange 0x170001 -10 10 65535\n"
                + "subdevice 0x180001 0x190004 4 0\nrange 0x170001 -10 10 65535\nrange 0x170002 0 0.02 65535\n"
                + Unplugged + "subdevice 0x180001 0x190004 2 0\nrange 0x170001 -10 10 65535\n";
            string log;
            // Words and fractions at the prompts ask again, as out-of-range numbers do.
            string text = Run.Piped("TestConsole_meIOSingleWriteAnalog_CS", description, "x\n2\n1.5\n1\n1\nabc\n5\n11\n\n\n", out log);
            Assert.Contains("2 AO sub-devices found in System\n\n1.   Device: 0  Sub-device: 0  Channels: 2  Ranges: 1\n"
                + "2.   Device: 0  Sub-device: 1  Channels: 4  Ranges: 2\n", text);
            Assert.Contains("1.   -10.00 - 10.00   Volt\n2.   0.00 - 0.02 Ampere\n", text);
            // 5 V in the -10 to 10 range with a maximum of 65535 gives (5 + 10) / 20 × 65535 =
            // 49151.25, printed and written as 49151.
            Assert.Contains("Output 5.00 V ( 49151 ) to Device: 0  Sub-device: 1\n", text);
            // Only one output happens, so the later 11, outside ±10 V, was refused and the value
            // prompt shown again.
            Assert.Equal(1, Run.Occurrences(text, "Output 5.00 V"));
            Assert.Equal(4, Run.Occurrences(text, "Output value V ( -10.00  - 10.00 )"));
            Assert.Equal(2, Run.Occurrences(text, "Channel number (0 - 3)"));
            Assert.Equal(3, Run.Occurrences(text, "Choose Subdevice:"));
            Assert.Contains("Program completed successfully", text);
            // The log holds just the one write, on channel 1 of the second subdevice.
            Assert.Equal("write device 0 subdevice 1 channel 1 value 49151\n", log);
            // With nothing to select, RETURN at the value prompt ends the program.
            text = Run.Piped("TestConsole_meIOSingleWriteAnalog_CS", Plugged + "subdevice 0x180001 0x190004 1 0\nrange 0x170001 -10 10 65535\n", "\n", out log);
            Assert.Contains("Program completed successfully", text);
        }

        [Fact]
        public void StreamReadPrintsTheSamplesOfTheFirstPluggedInDevice()
        {
            // Unplugged device 0 holds a subdevice of the same kind as the one the program picks,
            // with its own voltages, so choosing device 1 shows unplugged boards are skipped.
            string description = Unplugged + "subdevice 0x180002 0x190002 1 0\nrange 0x170001 -10 10 65535\nvoltages 0 9\n"
                + Plugged + "subdevice 0x180002 0x190004 1 0\nrange 0x170001 -10 10 65535\n"
                + "subdevice 0x180002 0x190002 1 0\nrange 0x170001 -10 10 65535\nvoltages 0 1 -1 2.5\n";
            using (Run run = new Run("TestConsole_meIOStreamRead_CS", description, true))
            {
                run.WaitFor("Press any key to start the acquisition");
                // Subdevice 1 is taken, not the plugged board's first 0x180002 subdevice: only the
                // 0x190002 subtype counts as streaming here.
                Assert.Contains("Device: 1, Subdevice: 1 is an AI-Streaming device", run.Output);
                // With timer_base 1000000, 10 Hz gives 1000000 / 10 = 100000 low ticks.
                Assert.Contains("Required Freq: 10.00 Achieved Freq: 10.00 Ticks low: 100000 Ticks high: 0", run.Output);
                Assert.Contains("d_phys_min: -10.00 d_phys_max: 10.00 i_digital_max: 65535", run.Output);
                run.Send("x");
                // Waiting for the third 2.50 V line means the voltage list has come round
                // repeatedly before ESC stops the acquisition.
                run.WaitFor("2.50 V\n", 3);
                run.Send(Escape);
                run.WaitFor("Acquisition ended");
                // Each sample prints its digital value, matching (V + 10) / 20 × 65535 rounded: 1
                // V gives 36044.25 → 36044, -1 V gives 29490.75 → 29491, 2.5 V gives 40959.375 →
                // 40959.
                Assert.Contains("Acquisition started\n\n36044  -  1.00 V\n29491  -  -1.00 V\n40959  -  2.50 V\n36044  -  1.00 V\n", run.Output);
                run.Send("x");
                run.Finish();
            }
        }

        [Fact]
        public void StreamWriteOutputsRampsUntilEscape()
        {
            string description = Plugged + "subdevice 0x180001 0x190002 1 0\nrange 0x170001 -10 10 65535\n"
                + "subdevice 0x180001 0x190002 1 0\nrange 0x170001 -10 10 65535\n";
            using (Run run = new Run("TestConsole_meIOStreamWriteAnalog_CS", description, true))
            {
                run.WaitFor("Press any key to continue");
                run.Send("x");
                run.WaitFor("Your choice (1 - 2)");
                run.Send("2\r");
                run.WaitFor("Press any key to start the output");
                // 2000 Hz on the 1000000 timer base gives 1000000 / 2000 = 500 low ticks.
                Assert.Contains("Required Freq: 2000.00 Achieved Freq: 2000.00 Ticks low: 500 Ticks high: 0", run.Output);
                run.Send("x");
                run.WaitFor("SPACE to add a new buffer");
                run.Send(" ");
                // The SPACE prompt showing a second time confirms the new buffer was queued before
                // ESC stops the output.
                run.WaitFor("SPACE to add a new buffer", 2);
                run.Send(Escape);
                run.WaitFor("Output ended");
                run.Send("x");
                run.WaitFor("Your choice (1 - 2)", 2);
                run.Send("\r");
                run.WaitFor("Program completed successfully");
                run.Send("x");
                run.Finish();
                // The start logs 20000 samples and the stop 40000, so the one SPACE added a second
                // buffer of 20000.
                Assert.Equal("stream start device 0 subdevice 1 rate 2000 Hz samples 20000\nstream stop device 0 subdevice 1 samples 40000\n", run.Log);
            }
            // With a single sub-device there is no menu: the program ends after its one output.
            using (Run run = new Run("TestConsole_meIOStreamWriteAnalog_CS", Plugged + "subdevice 0x180001 0x190002 1 0\nrange 0x170001 -10 10 65535\n", true))
            {
                run.WaitFor("Press any key to continue");
                run.Send("x");
                run.WaitFor("Press any key to start the output");
                run.Send("x");
                run.WaitFor("SPACE to add a new buffer");
                run.Send(Escape);
                run.WaitFor("Output ended");
                run.Send("x");
                run.WaitFor("Program completed successfully");
                run.Send("x");
                run.Finish();
            }
        }

        [Fact]
        public void PwmStartsAndStopsOnThreeCountersAndShowsARefusedStart()
        {
            // Device 0 has three 0x180006 subdevices at 1, 2 and 3, listed as one PWM choice; the
            // second board has none, so the menu has one entry.
            string description = Plugged + "subdevice 0x180001 0x190004 1 0\nsubdevice 0x180006 0x190003 1 0\nsubdevice 0x180006 0x190003 1 0\n"
                + "subdevice 0x180006 0x190003 1 0\n" + Plugged + "subdevice 0x180001 0x190004 1 0\n";
            // Out-of-range answers (5, 0, 100) ask again; a pre-scaler of 1 is refused by the counters.
            string log;
            string text = Run.Piped("TestConsole_meUtilityPWM_CS", description, "1\n5\n2\n0\n1000\n100\n50\n2\n1\n1\n1\n50\n1\n\n", out log);
            Assert.Contains("1.   On Device: 0, sub-devices 1, 2 and 3 are 8254 counter sub-devices", text);
            // Both prompts appear twice in the first round, because 5 and 100 are asked again, and
            // once in the second round, whose start is refused.
            Assert.Equal(3, Run.Occurrences(text, "Choose a value for 'iRef'"));
            Assert.Equal(3, Run.Occurrences(text, "Please enter a duty cycle"));
            Assert.Contains("ME_REF_CTR_INTERNAL_1MHZ        (iRef)\n                       1000      (iPrescaler)\n"
                + "                       50      (iDutyCycle)\n                       ME_PWM_START_CONNECT_INTERNAL   );   (iFlag)\n", text);
            Assert.Contains("PWM Started!", text);
            Assert.Contains("PWM Stopped!", text);
            // The second round's pre-scaler of 1 makes the start fail with error 6.
            Assert.Contains("****    meUtilityPWMStart - Error: 6    ****", text);
            Assert.Contains("Program completed successfully", text);
            // The refused start leaves no log line: only the first start across subdevices 1, 2
            // and 3 and its stop on subdevice 1 are recorded.
            Assert.Equal("pwm start device 0 subdevices 1 2 3 ref 0x1C0002 prescaler 1000 duty 50% flags 0x1\npwm stop device 0 subdevice 1\n", log);
        }

        [Fact]
        public void PwmReturnAtTheLastPromptEndsWithoutStarting()
        {
            string description = Plugged + "subdevice 0x180006 0x190003 1 0\nsubdevice 0x180006 0x190003 1 0\nsubdevice 0x180006 0x190003 1 0\n";
            using (Run run = new Run("TestConsole_meUtilityPWM_CS", description, true))
            {
                run.WaitFor("Press any key to continue");
                run.Send("x");
                // Each pair is a prompt to wait for and the answer sent with RETURN: device 1,
                // reference 2, pre-scaler 1000, duty 50 and entry 2 at the last menu.
                foreach (string[] step in new[] { new[] { "Your choice (1 - 1)", "1" }, new[] { "Your choice (1 - 4)", "2" },
                    new[] { "pre-scaler between", "1000" }, new[] { "duty cycle between", "50" }, new[] { "Your choice (1 - 2)", "2" } })
                {
                    run.WaitFor(step[0]);
                    run.Send(step[1] + "\r");
                }
                run.WaitFor("Press RETURN to terminate or any other key to call");
                run.Send("\r");
                run.WaitFor("Program completed successfully");
                run.Send("x");
                run.Finish();
                // An empty log shows RETURN at the last prompt ended the program without calling
                // the start.
                Assert.Equal("", run.Log);
            }
        }
    }
}
