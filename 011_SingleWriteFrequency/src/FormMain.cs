using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;

namespace Single_Write_Frequency
{
	/// ***************************************************************************
	/// <summary>   Main form of this sample.  </summary>
	/// ***************************************************************************
	public class FormMain : Form
	{
		#region Private members
		/// <summary>
		/// Constants mirror values the driver defines. The type and flag values must match the
		/// driver exactly, or queries and writes address the wrong item or fail.
		/// </summary>
		private const int ME_PLUGGED_IN = 1769473;
		private const int ME_TYPE_INVALID = 0;
		private const int ME_TYPE_AO = 1572865;
		private const int ME_TYPE_AI = 1572866;
		private const int ME_TYPE_DIO = 1572867;
		private const int ME_TYPE_DO = 1572868;
		private const int ME_TYPE_DI = 1572869;
		private const int ME_TYPE_CTR = 1572870;
		private const int ME_TYPE_EXT_IRQ = 1572871;
		private const int ME_TYPE_FIO = 1572872;
		private const int ME_TYPE_FO = 1572873;
		private const int ME_TYPE_FI = 1572874;
		private const int ME_TYPE_FPGA = 1572875;
		private const int ME_SUBTYPE_SINGLE = 1638404;
		/// <summary>
		/// This is a bit in the capability mask returned by meQuerySubdeviceCaps. It is tested with
		/// a bitwise AND, so other capability bits do not affect the result.
		/// </summary>
		private const int ME_CAPS_FO_SET_PORT_CONFIG = 16;
		private const int ME_IO_FO_CONFIG_OUT_HIGH_Z = 1966082;
		private const int ME_IO_FO_CONFIG_OUT_SINK = 1966083;
		private const int ME_IO_FO_CONFIG_OUT_SOURCE = 1966084;
		private const int ME_IO_FO_CONFIG_OUTPUT_ENABLE = 458753;
		private const int ME_IO_FO_CONFIG_SYN_OUTPUT_ENABLE = 458754;
		private const int ME_IO_SINGLE_TYPE_FO_GET_TIMER = 983041;
		private const int ME_IO_SINGLE_TYPE_FO_WRITETICKS = 983042;
		private const int ME_IO_FO_TOTAL_TIMER = 655364;
		private const int ME_IO_FO_FIRSTPHASE_TIMER = 655365;
		/// <summary>
		/// The flag values are single bits (16, 128, 256, 512, 1024, 2048), so they can be ORed
		/// together into one iFlags word without overlapping. The numeric value 16 is shared with
		/// ME_CAPS_FO_SET_PORT_CONFIG, but the two belong to different masks.
		/// </summary>
		private const int ME_IO_SINGLE_FLAGS_NONBLOCKING = 16;
		private const int ME_IO_SINGLE_FLAGS_FO_START_LEVEL_LOW = 128;
		private const int ME_IO_SINGLE_FLAGS_FO_START_SOFT = 256;
		private const int ME_IO_SINGLE_TYPE_FO_UPDATE_ONLY = 512;
		private const int ME_IO_SINGLE_TYPE_FO_TOTAL_TIMER = 1024;
		private const int ME_IO_SINGLE_TYPE_FO_FIRSTPHASE_TIMER = 2048;
		private const int ME_DEVNAME_SIZE = 64;
		private const int ME_ERRMSG_SIZE = 256;

		private System.Windows.Forms.TextBox textBoxInfo;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.Button btnAbout;
		private System.Windows.Forms.Button btnClearHwInfo;
		private System.Windows.Forms.Button btnClose;
		private System.Windows.Forms.GroupBox groupBox1;
		private System.Windows.Forms.ComboBox coBoxChannel;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.Button btnResetSubdev;
		private System.Windows.Forms.ComboBox coBoxSubDevs;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.GroupBox groupBox2;
		private System.Windows.Forms.Button btnSetConfig;
		private System.Windows.Forms.RadioButton rBtnSynchronousOutput;
		private System.Windows.Forms.RadioButton rBtnImmediateOutput;
		private System.Windows.Forms.GroupBox groupBox3;
		private System.Windows.Forms.GroupBox groupBox5;
		private System.Windows.Forms.TextBox txtBoxFirstPhase;
		private System.Windows.Forms.TextBox txtBoxTotalTime;
		private System.Windows.Forms.Label label6;
		private System.Windows.Forms.Label label5;
		private System.Windows.Forms.GroupBox groupBox4;
		private System.Windows.Forms.RadioButton rBtnStartLevelLow;
		private System.Windows.Forms.RadioButton rBtnStartLevelHigh;
		private System.Windows.Forms.RadioButton rBtnStarttypeSoft;
		private System.Windows.Forms.RadioButton rBtnStarttypeHard;
		private System.Windows.Forms.GroupBox groupBox6;
		private System.Windows.Forms.RadioButton rBtnWriteModeSynchronous;
		private System.Windows.Forms.RadioButton rBtnWriteModeDirect;
		private System.Windows.Forms.Button btnReadData;
		private System.Windows.Forms.Button btnWriteData;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.ComboBox coBoxPortConfiguration;

		/// <summary>
		/// This holds the meOpen result. It stays at -1 until the driver opens, and goes back to -1
		/// after meClose. Zero is the only "open" state, and CloseMEiDSDriver and GetFoSubdevices
		/// depend on that.
		/// </summary>
		private int openErrSuccess = -1;
		/// <summary>
		/// This is a running counter that prefixes read and write log entries. It is reset only by
		/// Clear Output.
		/// </summary>
		private int lineNumber = 0;
		/// <summary>   List of sub devices with some additional properties. </summary>
		List<FoSubdevice> subdeviceList = new List<FoSubdevice>();
		/// <summary>   Required designer variable. </summary>
		private System.ComponentModel.IContainer components = null;
		#endregion Private members

		#region Constructor
		
		/// ***************************************************************************
		/// <summary>   Default constructor. </summary>
		/// ***************************************************************************
		public FormMain()
		{
			InitializeComponent();
		}

		/// ***************************************************************************
		/// <summary>   Event handler for "Shown". Opens the MEiDS driver. </summary>
		///
		/// <param name="sender">   Source of the event. </param>
		/// <param name="e">        Event information. </param>
		/// ***************************************************************************
		private void FormMain_Shown(object sender, EventArgs e)
		{
			// The first-phase default is formatted with the current culture, so it parses back
			// through double.Parse under that same culture. With a comma-decimal culture, 0.2
			// becomes "0,2".
			txtBoxFirstPhase.Text = String.Format("{0:G}", 0.2); // german Info: 0.2 -> "0,2"
			// The port items must exist before the driver opens. Otherwise selecting the first
			// subdevice could leave SelectedItem null when GetSingleConfigParam reads it.
			FillPortConfiguration();
			OpenMEiDSDriver();  // starte MEiDS
		}

		/// ***************************************************************************
		/// <summary>   Event handler for. Called when form close. </summary>
		///
		/// <param name="sender">   Source of the event. </param>
		/// <param name="e">        Form closing event information. </param>
		/// ***************************************************************************
		private void FormMain_FormClosing(object sender, FormClosingEventArgs e)
		{
			CloseMEiDSDriver(); // stop MEiDS
		}

		/// ***************************************************************************
		/// <summary>   Event handler for btnClose click event. Closes the form. </summary>
		///
		/// <param name="sender">   Source of the event. </param>
		/// <param name="e">        Event information. </param>
		/// ***************************************************************************
		private void btnClose_Click(object sender, EventArgs e)
		{
			Close();
		}
		#endregion

		#region MEiDS Open/Close, get Subdevices
		
		/// ***************************************************************************
		/// <summary>   Open MEiDS driver.
		///             Loads the FO subdevices to subdeviceList. </summary>
		/// ***************************************************************************
		private void OpenMEiDSDriver()
		{
			try
			{
				textBoxInfo.AppendText("Opening Maindriver..." + Environment.NewLine);
				// Every later driver call assumes this returned 0. A missing native DLL surfaces
				// here as a DllNotFoundException, not as an error code.
				openErrSuccess = meIDS_CS.meIDS.meOpen(0);
				// if ok retrieve items
				if (openErrSuccess == 0)
				{
					DisplayVersionLibrary();
					DisplayVersionMainDriver();
					textBoxInfo.AppendText(Environment.NewLine);
					int numDevices;
					// The return code is ignored. If the call fails, numDevices keeps whatever
					// value the out parameter received.
					meIDS_CS.meIDS.meQueryNumberDevices(out numDevices);
					textBoxInfo.AppendText("Number of devices found: " + numDevices.ToString() + Environment.NewLine);
					GetFoSubdevices(numDevices);
				}
				else
					DisplayErrorMessage("meOpen - Error: ", openErrSuccess);
			}
			catch (DllNotFoundException exCep)
			{
				textBoxInfo.AppendText("The ME-iDS is not properly installed." + Environment.NewLine);
				textBoxInfo.AppendText(exCep.Message + Environment.NewLine);
			}
		}

		/// ***************************************************************************
		/// <summary>   Iterates over all available devices and retrieves the subdevices whose
		///             type is ME_TYPE_FO.  </summary>
		///
		/// <param name="numDevices">   Number of devices. </param>
		/// ***************************************************************************
		private void GetFoSubdevices(int numDevices)
		{
            int plugged;
			int errCode;
			// With zero devices, the loop is skipped. DisplaySubdevices still runs and then closes
			// the driver again, because the list is empty.
			if (openErrSuccess == 0 && numDevices > 0)
			{
				textBoxInfo.AppendText("Retrieving subdevices of type ME_TYPE_FO (Frequency-Out)..." + Environment.NewLine);
                for (int deviceCounter = 0; deviceCounter < numDevices; deviceCounter++)
				{
                    // Devices whose info query fails are skipped silently. Devices that are not
                    // plugged in are logged but not searched.
                    errCode = GetDevicePlugged(deviceCounter, out plugged);
					if (errCode == 0)
					{
						if (plugged == ME_PLUGGED_IN)
							GetSubdevicesByType(deviceCounter, ME_TYPE_FO);
						else
							textBoxInfo.AppendText("Device " + deviceCounter.ToString() + " not plugged in" + Environment.NewLine); 
					}
				}
			}
			DisplaySubdevices();
		}

		/// ***************************************************************************
		/// <summary>   Gets subdevices by type. </summary>
		///
		/// <param name="idxDevice">        Zero-based index of the device. </param>
		/// <param name="subdeviceType">    Type of the subdevice. </param>
		/// ***************************************************************************
		private void GetSubdevicesByType(int idxDevice, int subdeviceType)
		{
			int numSubdevices;
			int subdevTypeIndex;
			StringBuilder devName = new StringBuilder(ME_DEVNAME_SIZE);
			int errCode = meIDS_CS.meIDS.meQueryNumberSubdevices(idxDevice, out numSubdevices);
			if (errCode == 0)
			{
				meIDS_CS.meIDS.meQueryNameDevice(idxDevice, devName, devName.Capacity);
                // The loop does not step by one. Each query returns the index of the next matching
                // subdevice at or after subdevCounter, and the search resumes just past it. For
                // example, if matches are at 1 and 4, the counter goes 0→2→5. Any nonzero return,
                // including "none left", ends the search.
                for (int subdevCounter = 0; subdevCounter < numSubdevices; )
				{
					errCode = meIDS_CS.meIDS.meQuerySubdeviceByType(idxDevice, subdevCounter, subdeviceType,
						ME_SUBTYPE_SINGLE, out subdevTypeIndex);
					if (errCode == 0)
					{
						AddFoSubdevice(devName.ToString(), idxDevice, subdevTypeIndex, subdeviceType);
						subdevCounter = subdevTypeIndex + 1;
					}
					else
						break;
				}
			}
		}

		/// ***************************************************************************
		/// <summary>   Adds meIO Subdevice informations into subdeviceList and coBoxSubdevs.  </summary>
		///
		/// <param name="devName">          device name. </param>
		/// <param name="idxDevice">        Index of the device. </param>
		/// <param name="idxSubdevice">     Index of the subdevice. </param>
		/// <param name="subdeviceType">     type of the subdevice. </param>
		/// ***************************************************************************
		private void AddFoSubdevice(string devName, int idxDevice, int idxSubdevice, int subdeviceType)
		{
			// The return codes of both queries are ignored. The list and the combo box receive an
			// entry together, so their indices stay aligned. Every handler indexes subdeviceList
			// with coBoxSubDevs.SelectedIndex and relies on that alignment.
			int numOfChannels;
			meIDS_CS.meIDS.meQueryNumberChannels(idxDevice, idxSubdevice, out numOfChannels);
			int subdeviceCaps;
			meIDS_CS.meIDS.meQuerySubdeviceCaps(idxDevice, idxSubdevice, out subdeviceCaps);
			subdeviceList.Add(new FoSubdevice(devName, idxDevice, idxSubdevice, numOfChannels, subdeviceCaps));
			coBoxSubDevs.Items.Add(devName + ",  Device " + idxDevice.ToString() + ",  Subdevice " + idxSubdevice.ToString() +
				",  Type: " + GetSubDevTypeName(subdeviceType) + ",  Channels: " + numOfChannels);
		}

		/// ***************************************************************************
		/// <summary>   Event handler for btnResetSubdev click event. </summary>
		///
		/// <param name="sender">   Source of the event. </param>
		/// <param name="e">        Event information. </param>
		/// ***************************************************************************
		private void btnResetSubdev_Click(object sender, EventArgs e)
		{
			// This indexes without checking SelectedIndex. It relies on the button being enabled
			// only after DisplaySubdevices has selected item 0.
			FoSubdevice foSubdevice = subdeviceList[coBoxSubDevs.SelectedIndex];
			int errContinue = meIDS_CS.meIDS.meIOResetSubdevice(foSubdevice.deviceIndex, foSubdevice.subdevIndex, 0);
			if (errContinue == 0)
			{
				textBoxInfo.AppendText("Reset Device " + foSubdevice.deviceIndex.ToString() +
					", Subdevice " + foSubdevice.subdevIndex.ToString() + Environment.NewLine);
			}
			else
				DisplayErrorMessage("Error resetting Subdevice", errContinue);
		}

		/// ***************************************************************************
		/// <summary>   Event handler for btnSetConfig click event. </summary>
		///
		/// <param name="sender">   Source of the event. </param>
		/// <param name="e">        Event information. </param>
		/// ***************************************************************************
		private void btnSetConfig_Click(object sender, EventArgs e)
		{
			FoSubdevice foSubdevice;
			int errContinue;
			if (coBoxSubDevs.SelectedIndex >= 0)
			{
				foSubdevice = subdeviceList[coBoxSubDevs.SelectedIndex];
				errContinue = ConfigureFoSubdevice(foSubdevice, coBoxChannel.SelectedIndex);
				if (errContinue == 0)
					textBoxInfo.AppendText("Set config: Device " + foSubdevice.deviceIndex.ToString() +
						", Subdevice " + foSubdevice.subdevIndex.ToString() + ", Channel " + coBoxChannel.SelectedIndex.ToString() + 
						", " + GetFoConfigText() + Environment.NewLine);
				else
					DisplayErrorMessage("meIOSingleConfig - Error: ", errContinue);
			}
		}
		
		/// ***************************************************************************
		/// <summary>   Configure selected FO subdevice. </summary>
		///
		/// <param name="foSubdevice">  the FO subdevice to configure. </param>
		/// <param name="idxChannel">   Zero-based index of the channel. </param>
		///
		/// <returns>   return value of the called meIO function. </returns>
		/// ***************************************************************************
		private int ConfigureFoSubdevice(FoSubdevice foSubdevice, int idxChannel)
		{
			int singleConfigParam;
			int outputConfigParam;
			int result;

			// The port parameter is the first config argument and the output mode the third. The
			// zeros in the remaining slots are passed as they stand.
			singleConfigParam = GetSingleConfigParam(foSubdevice);
			outputConfigParam = GetOutputParam();
			result = meIDS_CS.meIDS.meIOSingleConfig(foSubdevice.deviceIndex, foSubdevice.subdevIndex, idxChannel,
				singleConfigParam, 0, outputConfigParam, 0, 0, 0);
			return result;
		}

		/// ***************************************************************************
		/// <summary>   Gets port configuration parameter. </summary>
		///
		/// <param name="foSubdevice">  the current FO subdevice. </param>
		///
		/// <returns>   First parameter of meIOSingleConfig. </returns>
		/// ***************************************************************************
		private int GetSingleConfigParam(FoSubdevice foSubdevice)
		{
			int portConfigParameter;
			// Only subdevices that report this capability honour the user's port choice. All
			// others get high impedance, whatever the combo box shows. The combo box is also
			// disabled for them in coBoxSubDevs_SelectedIndexChanged.
			if ((foSubdevice.subdeviceCaps & ME_CAPS_FO_SET_PORT_CONFIG) == ME_CAPS_FO_SET_PORT_CONFIG)
			{
				portConfigParameter = ((ComboBoxItem)coBoxPortConfiguration.SelectedItem).GetValue;
			}
			else
			{
				// Output is high impedance as default.
				portConfigParameter = ME_IO_FO_CONFIG_OUT_HIGH_Z;
			}
			return portConfigParameter;
		}

		/// ***************************************************************************
		/// <summary>   Get function parameter for output immediately or synchronous. </summary>
		///
		/// <returns>   Third parameter of meIOSingleConfig. </returns>
		/// ***************************************************************************
		private int GetOutputParam()
		{
			int configParam;
			if (rBtnImmediateOutput.Checked)
				configParam = ME_IO_FO_CONFIG_OUTPUT_ENABLE;
			else
				configParam = ME_IO_FO_CONFIG_SYN_OUTPUT_ENABLE;
			return configParam;
		}

		/// ***************************************************************************
		/// <summary>   Get the label text of the FO configuration group box radio button
		///             which is checked. </summary>
		///
		/// <returns>   Text of the FO configuration group box radio button which is checked. </returns>
		/// ***************************************************************************
		private string GetFoConfigText()
		{
			string text;
			if (rBtnImmediateOutput.Checked)
				text = rBtnImmediateOutput.Text;
			else
				text = rBtnSynchronousOutput.Text;
			return text;
		}

		/// ***************************************************************************
		/// <summary>   Event handler for btnReadData click event.  </summary>
		///
		/// <param name="sender">   Source of the event. </param>
		/// <param name="e">        Event information. </param>
		/// ***************************************************************************
		private void btnReadData_Click(object sender, EventArgs e)
		{
			FoSubdevice foSubdevice;
			int valueTotal;
			int valueFirstPhase;
			int channelIndex;
			int errContinue;

			// This checks Items.Count rather than SelectedIndex. DisplaySubdevices always selects
			// index 0 once items exist, so the two agree there.
			if (coBoxSubDevs.Items.Count > 0)
			{
				foSubdevice = subdeviceList[coBoxSubDevs.SelectedIndex];
				channelIndex = coBoxChannel.SelectedIndex;
				textBoxInfo.AppendText(Environment.NewLine + "Read Data" + Environment.NewLine);
				// Read total time of the current FO
				errContinue = ReadSingleValue(foSubdevice, channelIndex, ME_IO_SINGLE_TYPE_FO_TOTAL_TIMER,
					out valueTotal);
				// The first-phase timer is read only if the total read succeeded. The single error
				// report below covers whichever read failed.
				if (errContinue == 0)
				{
					// Read first phase time of the current FO
					errContinue = ReadSingleValue(foSubdevice, channelIndex, ME_IO_SINGLE_TYPE_FO_FIRSTPHASE_TIMER,
						out valueFirstPhase);
					if (errContinue == 0)
						DisplayReadBackValues(foSubdevice, channelIndex, valueFirstPhase, valueTotal);
				}
				if (errContinue != 0)
					DisplayErrorMessage("meIOSingle - Error: ", errContinue);
			}
		}

		/// ***************************************************************************
		/// <summary>   Reads a single value from subdevice. </summary>
		///
		/// <param name="foSubdevice">  the current FO subdevice. </param>
		/// <param name="idxChannel">   Zero-based index of the channel. </param>
		/// <param name="flags">        Bitmask of read flags. </param>
		/// <param name="value">        The value. </param>
		/// <returns>   return value of the called meIO function. </returns>
		/// ***************************************************************************
		private int ReadSingleValue(FoSubdevice foSubdevice, int idxChannel, int flags, out int value)
		{
			// A one-element array is passed by ref to its first element, so the driver writes
			// iValue back into this struct.
			meIDS_CS.meIDS.meIOSingle_t[] singleValue = new meIDS_CS.meIDS.meIOSingle_t[1];
			singleValue[0].iDevice = foSubdevice.deviceIndex;
			singleValue[0].iSubdevice = foSubdevice.subdevIndex;
			singleValue[0].iChannel = idxChannel;
			// The direction is fixed to "get timer". The flags choose which timer, total or first
			// phase, is read.
			singleValue[0].iDir = ME_IO_SINGLE_TYPE_FO_GET_TIMER;
			singleValue[0].iValue = 0;
			singleValue[0].iTimeOut = 0;
			singleValue[0].iFlags = flags;
			// Arguments are one entry and flags 0. iValue is copied out even when errCode is
			// nonzero, so callers must check the code before using the value.
			int errCode = meIDS_CS.meIDS.meIOSingle(ref singleValue[0], 1, 0);
			value = singleValue[0].iValue;
			return errCode;
		}

		/// ***************************************************************************
		/// <summary>   Display values read from current FO subdevice.  </summary>
		///
		/// <param name="foSubdevice">  the current FO subdevice. </param>
		/// <param name="idxChannel">   Zero-based index of the channel. </param>
		/// <param name="value1stPhase">  number of ticks. </param>
		/// <param name="valueTotal">     number of ticks. </param>
		/// ***************************************************************************
		private void DisplayReadBackValues(FoSubdevice foSubdevice, int idxChannel, int value1stPhase, int valueTotal)
		{
			lineNumber++;
			textBoxInfo.AppendText(String.Format("{0:00}", lineNumber) + " Read from " + foSubdevice.deviceName + ",  Device: " +
				foSubdevice.deviceIndex.ToString() + ",  Subdevice: " + foSubdevice.subdevIndex.ToString() + 
				",  Channel: " + idxChannel.ToString() + Environment.NewLine);
			textBoxInfo.AppendText("  Ticks total: " + valueTotal.ToString() + Environment.NewLine);
			textBoxInfo.AppendText("  Ticks first phase: " + value1stPhase.ToString() + Environment.NewLine);
		}

		/// ***************************************************************************
		/// <summary>   Event handler for btnWriteData click event. Writes data to current 
		///             FO subdevice. </summary>
		///
		/// <param name="sender">   Source of the event. </param>
		/// <param name="e">        Event information. </param>
		/// ***************************************************************************
		private void btnWriteData_Click(object sender, EventArgs e)
		{
			FoSubdevice foSubdevice;
			int channelIndex;
			double  secondsTotal;
			double secondsFirstPhase;
			int ticksTotal;
			int ticksFirstPhase;
			int errContinue; 
			
			if (coBoxSubDevs.SelectedIndex >= 0)
			{
				foSubdevice = subdeviceList[coBoxSubDevs.SelectedIndex];
				channelIndex = coBoxChannel.SelectedIndex;
				textBoxInfo.AppendText(Environment.NewLine + "Write Data" + Environment.NewLine);
				try
				{
					// Parse signal times to doubles
					secondsFirstPhase = double.Parse(txtBoxFirstPhase.Text);
					secondsTotal = double.Parse(txtBoxTotalTime.Text); 
					// Convert/normalize signal time to current FO frequency
					errContinue = ConvertTimeToTicks(foSubdevice, ME_IO_FO_TOTAL_TIMER, ref secondsTotal, out ticksTotal);
					// The driver may adjust secondsTotal, passed by ref, to the time it can
					// actually produce. The log then shows the adjusted value, not the typed one.
					if (errContinue == 0)
					{
						// Write total ticks
						errContinue = WriteTicks(foSubdevice, channelIndex, GetFoTotalTimeFlags(), ticksTotal);
						if (errContinue == 0)
						{
							// Convert/normalize signal time to current FO frequency
							errContinue = ConvertTimeToTicks(foSubdevice, ME_IO_FO_FIRSTPHASE_TIMER, ref secondsFirstPhase, out ticksFirstPhase);
							if (errContinue == 0)
							{
								// Write First Phase ticks
								errContinue = WriteTicks(foSubdevice, channelIndex, GetFoFirstPhaseTimeFlags(), ticksFirstPhase);
								if (errContinue == 0)
									DisplayTimeValues(foSubdevice, channelIndex, secondsTotal, secondsFirstPhase, ticksTotal, ticksFirstPhase);
							}
						}
					}
					if (errContinue != 0)
						DisplayErrorMessage("Error: ", errContinue);
				}
				catch (System.Exception exc)
				{
					// Unlike the other log lines, this message has no trailing newline.
					textBoxInfo.AppendText("Error: " + exc.Message);
				}
			}
		}
		
		/// ***************************************************************************
		/// <summary>   Display time values. </summary>
		///
		/// <param name="foSubdevice">  the current FO subdevice. </param>
		/// <param name="idxChannel">   Zero-based index of the channel. </param>
		/// <param name="secondsTotal">     number of seconds. </param>
		/// <param name="secondsFirstPhase">    number of seconds. </param>
		/// <param name="ticksTotal">       number of ticks. </param>
		/// <param name="ticksFirstPhase">      number of ticks. </param>
		/// ***************************************************************************
		private void DisplayTimeValues(FoSubdevice foSubdevice, int idxChannel, double secondsTotal, double secondsFirstPhase,
			int ticksTotal, int ticksFirstPhase)
		{
			lineNumber++;
			textBoxInfo.AppendText(String.Format("{0:00}", lineNumber) + " Write to " + foSubdevice.deviceName +  ",  Device: " + 
				foSubdevice.deviceIndex.ToString() + ",  Subdevice: " + foSubdevice.subdevIndex.ToString() + 
				",  Channel: " + idxChannel.ToString() + Environment.NewLine);
			// The frequency is the reciprocal of the period. For example, 0.5 s gives 2 Hz. A
			// period of 0 produces an infinite value in the text instead of throwing, because the
			// division is in double.
			textBoxInfo.AppendText((String.Format("  Total time: {0:0.##########} sec, frequency: {1:0.##########} Hz",
				secondsTotal, 1/secondsTotal)) + ",  Ticks: " + ticksTotal.ToString() + Environment.NewLine);
			textBoxInfo.AppendText((String.Format("  First phase time: {0:0.##########} sec", secondsFirstPhase))
				+ ",  Ticks: " + ticksFirstPhase.ToString() + Environment.NewLine);
		}

		/// ***************************************************************************
		/// <summary>   Get flags from the start group box for first phase flags.  </summary>
		///
		/// <returns>   bit masked integer value of the flags. </returns>
		/// ***************************************************************************
		private int GetFoFirstPhaseTimeFlags()
		{
			// Only the first-phase write carries the start-level and start-type options.
			int flags = ME_IO_SINGLE_TYPE_FO_FIRSTPHASE_TIMER;

			// signal start level
			if (rBtnWriteModeSynchronous.Checked)
				flags |= ME_IO_SINGLE_FLAGS_NONBLOCKING;
			if (rBtnStartLevelLow.Checked)
				flags |= ME_IO_SINGLE_FLAGS_FO_START_LEVEL_LOW;
			if (rBtnStarttypeSoft.Checked)
				flags |= ME_IO_SINGLE_FLAGS_FO_START_SOFT;
			return flags;
		}
		
		/// ***************************************************************************
		/// <summary>   Get flags from the start group box for total flags. </summary>
		///
		/// <returns>   bit masked integer value of the flags. </returns>
		/// ***************************************************************************
		private int GetFoTotalTimeFlags()
		{
			int flags = 0;

			// write mode 
			if (rBtnWriteModeSynchronous.Checked)
				flags |= ME_IO_SINGLE_FLAGS_NONBLOCKING;
			// UPDATE_ONLY is set on the total write only, alongside its timer-select bit. The
			// first-phase write that follows carries the start options.
			flags |= ME_IO_SINGLE_TYPE_FO_UPDATE_ONLY | ME_IO_SINGLE_TYPE_FO_TOTAL_TIMER;
			return flags;
		}

		/// ***************************************************************************
		/// <summary>   Normalize the secondsAchived to FO subdevices current frequency by
		///             calling meIOSingleTimeToTicks. </summary>
		///
		/// <param name="foSubdevice">      the current FO subdevice. </param>
		/// <param name="timer">            Timer Type: ME_IO_FO_TOTAL_TIMER or
		///                                 ME_IO_FO_FIRSTPHASE_TIMER. </param>
		/// <param name="secondsAchived">   Signal time to be achived. </param>
		/// <param name="ticks">            [out] resulting number of ticks. </param>
		///
		/// <returns>   return value of the called meIO function. </returns>
		/// ***************************************************************************
		private int ConvertTimeToTicks(FoSubdevice foSubdevice, int timer, ref double secondsAchived, out int ticks)
		{
			int ticksHigh;
			// The driver fills ticks and may rewrite secondsAchived to the value those ticks
			// produce. ticksHigh is discarded.
			int errCode = meIDS_CS.meIDS.meIOSingleTimeToTicks(foSubdevice.deviceIndex, foSubdevice.subdevIndex, 
				timer, ref secondsAchived, out ticks, out ticksHigh, 0);
			return errCode;
		}

		/// ***************************************************************************
		/// <summary>   Writes the ticks value. </summary>
		///
		/// <param name="foSubdevice">  the current FO subdevice. </param>
		/// <param name="idxChannel">   Zero-based index of the channel. </param>
		/// <param name="flags">        bit masked flag value. </param>
		/// <param name="ticks">        number of ticks. </param>
		///
		/// <returns>   return value of the called meIO function. </returns>
		/// ***************************************************************************
		private int WriteTicks(FoSubdevice foSubdevice, int idxChannel, int flags, int ticks)
		{
			meIDS_CS.meIDS.meIOSingle_t[]  singleValue = new meIDS_CS.meIDS.meIOSingle_t[1];
			singleValue[0].iDevice = foSubdevice.deviceIndex;
			singleValue[0].iSubdevice = foSubdevice.subdevIndex;
			singleValue[0].iChannel = idxChannel;
			singleValue[0].iDir = ME_IO_SINGLE_TYPE_FO_WRITETICKS;
			singleValue[0].iValue = ticks;
			singleValue[0].iTimeOut = 0;
			singleValue[0].iFlags = flags;
			int errCode = meIDS_CS.meIDS.meIOSingle(ref singleValue[0], 1, 0);
			return errCode;
		}
		#endregion // MEiDS Driver stuff

		#region Helpers
		
		/// ***************************************************************************
		/// <summary>   Close MEiDS driver. </summary>
		/// ***************************************************************************
		private void CloseMEiDSDriver()
		{
			if (openErrSuccess == 0)
			{
				// Resetting to -1 makes repeat calls no-ops. Form closing therefore does nothing
				// after DisplaySubdevices has already closed the driver when no subdevices were
				// found.
				meIDS_CS.meIDS.meClose(0);
				openErrSuccess = -1;

				// Change status of components
				btnReadData.Enabled = false;
				btnResetSubdev.Enabled = false;
				btnSetConfig.Enabled = false;
				// The list and both combo boxes are cleared together so indices stay aligned.
				// Clearing coBoxSubDevs raises SelectedIndexChanged, and the handler copes with
				// index -1.
				subdeviceList.Clear();
				coBoxSubDevs.Items.Clear();
				coBoxChannel.Items.Clear();
			}
		}

		/// ***************************************************************************
		/// <summary>   Event handler for coBoxSubDevs index changed event.  </summary>
		///
		/// <param name="sender">   Source of the event. </param>
		/// <param name="e">        Event information. </param>
		/// ***************************************************************************
		private void coBoxSubDevs_SelectedIndexChanged(object sender, EventArgs e)
		{
			FoSubdevice foSubdevice;

			coBoxChannel.Items.Clear(); // Remove items from previous subdevice
			if (coBoxSubDevs.SelectedIndex >= 0)
			{
				foSubdevice = subdeviceList[coBoxSubDevs.SelectedIndex];
				// The combo box is enabled only when the capability bit is set. This mirrors the
				// test in GetSingleConfigParam.
				coBoxPortConfiguration.Enabled = (foSubdevice.subdeviceCaps & ME_CAPS_FO_SET_PORT_CONFIG) == ME_CAPS_FO_SET_PORT_CONFIG;
				FillChannels(foSubdevice);
			}
		}

		/// ***************************************************************************
		/// <summary>   Add channels of current foSubdevice to the channel combo box.  </summary>
		///
		/// <param name="foSubdevice">  the current FO subdevice. </param>
		/// ***************************************************************************
		private void FillChannels(FoSubdevice foSubdevice)
		{
			for (int channelCounter = 0; channelCounter < foSubdevice.numOfChannels; ++channelCounter)
				coBoxChannel.Items.Add(channelCounter.ToString());
			// The first channel is preselected so handlers never pass -1 as the channel, unless
			// the subdevice reports no channels.
			if (coBoxChannel.Items.Count > 0)
				coBoxChannel.SelectedIndex = 0;
		}

		/// ***************************************************************************
		/// <summary>   Display in textBoxInfo. </summary>
		/// ***************************************************************************
		private void DisplaySubdevices()
		{
			if (coBoxSubDevs.Items.Count > 0)
			{
				textBoxInfo.AppendText("Number of Frequency-Out subdevices found: " + coBoxSubDevs.Items.Count.ToString() + Environment.NewLine);
				for (int subDevCount = 0; subDevCount < coBoxSubDevs.Items.Count; subDevCount++)
				{
					textBoxInfo.AppendText(coBoxSubDevs.Items[subDevCount] + Environment.NewLine);
				}
				textBoxInfo.AppendText(Environment.NewLine);
				// Selecting index 0 raises SelectedIndexChanged, which fills the channel list
				// before the buttons become usable.
				coBoxSubDevs.SelectedIndex = 0;
				btnReadData.Enabled = true; 
				btnResetSubdev.Enabled = true;
				btnWriteData.Enabled = true;
				btnSetConfig.Enabled = true;				
			}
			else
			{
				textBoxInfo.AppendText("No Frequency-Out subdevices found." + Environment.NewLine);
				// With no FO subdevice there is nothing to drive, so the driver is released right
				// away.
				CloseMEiDSDriver();
			}
		}
		
		/// ***************************************************************************
		/// <summary>   Displays an error message. </summary>
		///
		/// <param name="message">     The message. </param>
		/// <param name="meError">  Error code. </param>
		/// ***************************************************************************
		private void DisplayErrorMessage(string message, int meError)
		{
			StringBuilder errMsg = new StringBuilder(ME_ERRMSG_SIZE);
			textBoxInfo.AppendText(message + meError.ToString() + Environment.NewLine);
			// The buffer capacity is passed so the driver knows how much text it may write. The
			// message text comes from the driver for the given code.
			meIDS_CS.meIDS.meErrorGetMessage(meError, errMsg, errMsg.Capacity);
			textBoxInfo.AppendText("ErrorMessage: " + errMsg + Environment.NewLine);
		}

		/// ***************************************************************************
		/// <summary>   Fills the port configuration combo box. </summary>
		/// ***************************************************************************
		private void FillPortConfiguration()
		{
			coBoxPortConfiguration.Items.Add(new ComboBoxItem(@"High impedance", ME_IO_FO_CONFIG_OUT_HIGH_Z));
			coBoxPortConfiguration.Items.Add(new ComboBoxItem(@"Sink", ME_IO_FO_CONFIG_OUT_SINK));
			coBoxPortConfiguration.Items.Add(new ComboBoxItem(@"Source", ME_IO_FO_CONFIG_OUT_SOURCE));
			coBoxPortConfiguration.SelectedIndex = 0;
		}

		/// ***************************************************************************
		/// <summary>   Displays the version main driver. </summary>
		/// ***************************************************************************
		private void DisplayVersionMainDriver()
		{
			int version;

			meIDS_CS.meIDS.meQueryVersionMainDriver(out version);
			textBoxInfo.AppendText("Maindriver version: " + MeVersionToString(version) + Environment.NewLine);
		}

		/// ***************************************************************************
		/// <summary>   Displays the version library. </summary>
		///
		/// <returns>   the library version. </returns>
		/// ***************************************************************************
		int DisplayVersionLibrary()
		{
			int version;

			meIDS_CS.meIDS.meQueryVersionLibrary(out version);
			textBoxInfo.AppendText("Library version: " + MeVersionToString(version) + Environment.NewLine);
			return version;
		}

		/// ***************************************************************************
		/// <summary>   query if a device is plugged-in or not </summary>
		/// <param name="idxDevice">Zero-based index of the device.</param>
		/// <param name="plugged">[out] Pointer to an integer which receives information whether
		///                         device is plugged-in or not.</param>
		/// <returns>   return value of the called ME-(i)DS function. </returns>
		/// ***************************************************************************
		int GetDevicePlugged(int idxDevice, out int plugged)
		{
			int vendorId;
			int deviceId;
			int serialNo;
			int busType;
			int busNo;
			int devNo;
			int funcNo;
			// Only plugged is used. The other out values are required by the call's signature and
			// are discarded.
			int errCode = meIDS_CS.meIDS.meQueryInfoDevice(idxDevice, out vendorId, out deviceId, out serialNo,
                out busType, out busNo, out devNo, out funcNo, out plugged);
			return errCode;
		}

		/// ***************************************************************************
		/// <summary>   Gets the string representation of a subdevice type constant. </summary>
		///
		/// <param name="subdeviceType">	Type of the subdevice.</param>
		///
		/// <returns>   The string representation of the type. </returns>
		/// ***************************************************************************
		private string GetSubDevTypeName(int subdeviceType)
		{
			string subdevTypeName;

			switch (subdeviceType)
			{
				case ME_TYPE_INVALID:
					subdevTypeName = "ME_TYPE_INVALID";
					break;
				case ME_TYPE_AI:
					subdevTypeName = "ME_TYPE_AI";
					break;
				case ME_TYPE_AO:
					subdevTypeName = "ME_TYPE_AO";
					break;
				case ME_TYPE_DIO:
					subdevTypeName = "ME_TYPE_DIO";
					break;
				case ME_TYPE_DO:
					subdevTypeName = "ME_TYPE_DO";
					break;
				case ME_TYPE_DI:
					subdevTypeName = "ME_TYPE_DI";
					break;
				case ME_TYPE_CTR:
					 subdevTypeName = "ME_TYPE_CTR";
					break;
				case ME_TYPE_EXT_IRQ:
					subdevTypeName = "ME_TYPE_EXT_IRQ";
					break;
				case ME_TYPE_FIO:
					subdevTypeName = "ME_TYPE_FIO";
					break;
				case ME_TYPE_FO:
					subdevTypeName = "ME_TYPE_FO";
					break;
				case ME_TYPE_FI:
					subdevTypeName = "ME_TYPE_FI";
					break;
				case ME_TYPE_FPGA:
					subdevTypeName = "ME_TYPE_FPGA";
					break;
				default:
					// Unknown codes are shown in hex. For example, 255 becomes "0xFF".
					subdevTypeName = String.Format("0x{0:X}", subdeviceType);
					break;
			}
			return subdevTypeName;
		}
		
		/// ***************************************************************************
		/// <summary>   Event handler for btnClearHwInfo click event. Clears the informational output. 
		///             </summary>
		///
		/// <param name="sender">   Source of the event. </param>
		/// <param name="e">        Event information. </param>
		/// ***************************************************************************
		private void btnClearHwInfo_Click(object sender, EventArgs e)
		{
			textBoxInfo.Clear();
			lineNumber = 0;
		}

		/// ***************************************************************************
		/// <summary>   Converts an integer containing the meOpen version into a string
		///             representation by extracting each part with a Shift and a mask 
		///             operation. </summary>
		/// <param name="version">  version as an integer. </param>
		/// <returns>   The version as a string representation. </returns>
		/// ***************************************************************************
		private string MeVersionToString(int version)
		{
			return String.Format("{0}.{1}.{2}.{3}", version >> 24, 0xFF&(version >> 16), 0xFF&(version >> 8), 0xFF&(version));
		}

		/// ***************************************************************************
		/// <summary>   Event handler. Called by btnAbout for button click events. </summary>
		/// <param name="sender">Source of the event.</param>
		/// <param name="e">Event information.</param>
		/// ***************************************************************************
		private void btnAbout_Click(object sender, EventArgs e)
		{
			AboutBox1 aboutBox1 = new AboutBox1();
			aboutBox1.ShowDialog();
		}

		#endregion

		#region Designer
		
		/// ***************************************************************************
		/// <summary>   Clean up any resources being used. </summary>
		///
		/// <param name="disposing">    true if managed resources should be disposed; otherwise,
		///                             false. </param>
		/// ***************************************************************************
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// ***************************************************************************
		/// <summary>   Required method for Designer support - do not modify
		///             the contents of this method with the code editor. </summary>
		/// ***************************************************************************
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormMain));
			this.textBoxInfo = new System.Windows.Forms.TextBox();
			this.label3 = new System.Windows.Forms.Label();
			this.btnAbout = new System.Windows.Forms.Button();
			this.btnClearHwInfo = new System.Windows.Forms.Button();
			this.btnClose = new System.Windows.Forms.Button();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.coBoxPortConfiguration = new System.Windows.Forms.ComboBox();
			this.label1 = new System.Windows.Forms.Label();
			this.btnSetConfig = new System.Windows.Forms.Button();
			this.groupBox3 = new System.Windows.Forms.GroupBox();
			this.btnReadData = new System.Windows.Forms.Button();
			this.btnWriteData = new System.Windows.Forms.Button();
			this.groupBox6 = new System.Windows.Forms.GroupBox();
			this.rBtnWriteModeSynchronous = new System.Windows.Forms.RadioButton();
			this.rBtnWriteModeDirect = new System.Windows.Forms.RadioButton();
			this.groupBox5 = new System.Windows.Forms.GroupBox();
			this.rBtnStarttypeSoft = new System.Windows.Forms.RadioButton();
			this.rBtnStarttypeHard = new System.Windows.Forms.RadioButton();
			this.txtBoxFirstPhase = new System.Windows.Forms.TextBox();
			this.txtBoxTotalTime = new System.Windows.Forms.TextBox();
			this.label6 = new System.Windows.Forms.Label();
			this.label5 = new System.Windows.Forms.Label();
			this.groupBox4 = new System.Windows.Forms.GroupBox();
			this.rBtnStartLevelLow = new System.Windows.Forms.RadioButton();
			this.rBtnStartLevelHigh = new System.Windows.Forms.RadioButton();
			this.groupBox2 = new System.Windows.Forms.GroupBox();
			this.rBtnSynchronousOutput = new System.Windows.Forms.RadioButton();
			this.rBtnImmediateOutput = new System.Windows.Forms.RadioButton();
			this.coBoxChannel = new System.Windows.Forms.ComboBox();
			this.label4 = new System.Windows.Forms.Label();
			this.btnResetSubdev = new System.Windows.Forms.Button();
			this.coBoxSubDevs = new System.Windows.Forms.ComboBox();
			this.label2 = new System.Windows.Forms.Label();
			this.groupBox1.SuspendLayout();
			this.groupBox3.SuspendLayout();
			this.groupBox6.SuspendLayout();
			this.groupBox5.SuspendLayout();
			this.groupBox4.SuspendLayout();
			this.groupBox2.SuspendLayout();
			this.SuspendLayout();
			// 
			// textBoxInfo
			// 
			this.textBoxInfo.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
			this.textBoxInfo.Location = new System.Drawing.Point(12, 272);
			this.textBoxInfo.Multiline = true;
			this.textBoxInfo.Name = "textBoxInfo";
			this.textBoxInfo.ScrollBars = System.Windows.Forms.ScrollBars.Both;
			this.textBoxInfo.Size = new System.Drawing.Size(630, 177);
			this.textBoxInfo.TabIndex = 26;
			this.textBoxInfo.WordWrap = false;
			// 
			// label3
			// 
			this.label3.AutoSize = true;
			this.label3.Location = new System.Drawing.Point(12, 256);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(151, 13);
			this.label3.TabIndex = 25;
			this.label3.Text = "Hardware info and data output";
			// 
			// btnAbout
			// 
			this.btnAbout.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.btnAbout.Location = new System.Drawing.Point(125, 455);
			this.btnAbout.Name = "btnAbout";
			this.btnAbout.Size = new System.Drawing.Size(105, 23);
			this.btnAbout.TabIndex = 24;
			this.btnAbout.Text = "Info";
			this.btnAbout.UseVisualStyleBackColor = true;
			this.btnAbout.Click += new System.EventHandler(this.btnAbout_Click);
			// 
			// btnClearHwInfo
			// 
			this.btnClearHwInfo.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.btnClearHwInfo.Location = new System.Drawing.Point(14, 455);
			this.btnClearHwInfo.Name = "btnClearHwInfo";
			this.btnClearHwInfo.Size = new System.Drawing.Size(105, 23);
			this.btnClearHwInfo.TabIndex = 23;
			this.btnClearHwInfo.Text = "Clear Output";
			this.btnClearHwInfo.UseVisualStyleBackColor = true;
			this.btnClearHwInfo.Click += new System.EventHandler(this.btnClearHwInfo_Click);
			// 
			// btnClose
			// 
			this.btnClose.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.btnClose.Location = new System.Drawing.Point(537, 455);
			this.btnClose.Name = "btnClose";
			this.btnClose.Size = new System.Drawing.Size(105, 23);
			this.btnClose.TabIndex = 19;
			this.btnClose.Text = "Close";
			this.btnClose.UseVisualStyleBackColor = true;
			this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.coBoxPortConfiguration);
			this.groupBox1.Controls.Add(this.label1);
			this.groupBox1.Controls.Add(this.btnSetConfig);
			this.groupBox1.Controls.Add(this.groupBox3);
			this.groupBox1.Controls.Add(this.groupBox2);
			this.groupBox1.Controls.Add(this.coBoxChannel);
			this.groupBox1.Controls.Add(this.label4);
			this.groupBox1.Controls.Add(this.btnResetSubdev);
			this.groupBox1.Controls.Add(this.coBoxSubDevs);
			this.groupBox1.Controls.Add(this.label2);
			this.groupBox1.Location = new System.Drawing.Point(12, 12);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(630, 241);
			this.groupBox1.TabIndex = 27;
			this.groupBox1.TabStop = false;
			this.groupBox1.Text = " FO Subdevices ";
			// 
			// coBoxPortConfiguration
			// 
			this.coBoxPortConfiguration.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.coBoxPortConfiguration.Enabled = false;
			this.coBoxPortConfiguration.FormattingEnabled = true;
			this.coBoxPortConfiguration.Location = new System.Drawing.Point(330, 46);
			this.coBoxPortConfiguration.Name = "coBoxPortConfiguration";
			this.coBoxPortConfiguration.Size = new System.Drawing.Size(176, 21);
			this.coBoxPortConfiguration.TabIndex = 15;
			// 
			// label1
			// 
			this.label1.AutoSize = true;
			this.label1.Location = new System.Drawing.Point(231, 49);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(93, 13);
			this.label1.TabIndex = 14;
			this.label1.Text = "Port configuration:";
			this.label1.TextAlign = System.Drawing.ContentAlignment.TopRight;
			// 
			// btnSetConfig
			// 
			this.btnSetConfig.Enabled = false;
			this.btnSetConfig.Location = new System.Drawing.Point(11, 151);
			this.btnSetConfig.Name = "btnSetConfig";
			this.btnSetConfig.Size = new System.Drawing.Size(108, 23);
			this.btnSetConfig.TabIndex = 2;
			this.btnSetConfig.Text = "Set Config";
			this.btnSetConfig.UseVisualStyleBackColor = true;
			this.btnSetConfig.Click += new System.EventHandler(this.btnSetConfig_Click);
			// 
			// groupBox3
			// 
			this.groupBox3.Controls.Add(this.btnReadData);
			this.groupBox3.Controls.Add(this.btnWriteData);
			this.groupBox3.Controls.Add(this.groupBox6);
			this.groupBox3.Controls.Add(this.groupBox5);
			this.groupBox3.Controls.Add(this.txtBoxFirstPhase);
			this.groupBox3.Controls.Add(this.txtBoxTotalTime);
			this.groupBox3.Controls.Add(this.label6);
			this.groupBox3.Controls.Add(this.label5);
			this.groupBox3.Controls.Add(this.groupBox4);
			this.groupBox3.Location = new System.Drawing.Point(157, 77);
			this.groupBox3.Name = "groupBox3";
			this.groupBox3.Size = new System.Drawing.Size(467, 156);
			this.groupBox3.TabIndex = 13;
			this.groupBox3.TabStop = false;
			this.groupBox3.Text = " Write ";
			// 
			// btnReadData
			// 
			this.btnReadData.Enabled = false;
			this.btnReadData.Location = new System.Drawing.Point(350, 125);
			this.btnReadData.Name = "btnReadData";
			this.btnReadData.Size = new System.Drawing.Size(105, 23);
			this.btnReadData.TabIndex = 8;
			this.btnReadData.Text = "Read Data";
			this.btnReadData.UseVisualStyleBackColor = true;
			this.btnReadData.Click += new System.EventHandler(this.btnReadData_Click);
			// 
			// btnWriteData
			// 
			this.btnWriteData.Enabled = false;
			this.btnWriteData.Location = new System.Drawing.Point(350, 93);
			this.btnWriteData.Name = "btnWriteData";
			this.btnWriteData.Size = new System.Drawing.Size(105, 23);
			this.btnWriteData.TabIndex = 7;
			this.btnWriteData.Text = "Write Data";
			this.btnWriteData.UseVisualStyleBackColor = true;
			this.btnWriteData.Click += new System.EventHandler(this.btnWriteData_Click);
			// 
			// groupBox6
			// 
			this.groupBox6.Controls.Add(this.rBtnWriteModeSynchronous);
			this.groupBox6.Controls.Add(this.rBtnWriteModeDirect);
			this.groupBox6.Location = new System.Drawing.Point(301, 17);
			this.groupBox6.Name = "groupBox6";
			this.groupBox6.Size = new System.Drawing.Size(159, 67);
			this.groupBox6.TabIndex = 6;
			this.groupBox6.TabStop = false;
			this.groupBox6.Text = " Write mode ";
			// 
			// rBtnWriteModeSynchronous
			// 
			this.rBtnWriteModeSynchronous.AutoSize = true;
			this.rBtnWriteModeSynchronous.Location = new System.Drawing.Point(6, 42);
			this.rBtnWriteModeSynchronous.Name = "rBtnWriteModeSynchronous";
			this.rBtnWriteModeSynchronous.Size = new System.Drawing.Size(147, 17);
			this.rBtnWriteModeSynchronous.TabIndex = 1;
			this.rBtnWriteModeSynchronous.TabStop = true;
			this.rBtnWriteModeSynchronous.Text = "Synchronous (with others)";
			this.rBtnWriteModeSynchronous.UseVisualStyleBackColor = true;
			// 
			// rBtnWriteModeDirect
			// 
			this.rBtnWriteModeDirect.AutoSize = true;
			this.rBtnWriteModeDirect.Checked = true;
			this.rBtnWriteModeDirect.Location = new System.Drawing.Point(6, 19);
			this.rBtnWriteModeDirect.Name = "rBtnWriteModeDirect";
			this.rBtnWriteModeDirect.Size = new System.Drawing.Size(105, 17);
			this.rBtnWriteModeDirect.TabIndex = 0;
			this.rBtnWriteModeDirect.TabStop = true;
			this.rBtnWriteModeDirect.Text = "Direct (start now)";
			this.rBtnWriteModeDirect.UseVisualStyleBackColor = true;
			// 
			// groupBox5
			// 
			this.groupBox5.Controls.Add(this.rBtnStarttypeSoft);
			this.groupBox5.Controls.Add(this.rBtnStarttypeHard);
			this.groupBox5.Location = new System.Drawing.Point(123, 17);
			this.groupBox5.Name = "groupBox5";
			this.groupBox5.Size = new System.Drawing.Size(172, 67);
			this.groupBox5.TabIndex = 5;
			this.groupBox5.TabStop = false;
			this.groupBox5.Text = " Signal start type ";
			// 
			// rBtnStarttypeSoft
			// 
			this.rBtnStarttypeSoft.AutoSize = true;
			this.rBtnStarttypeSoft.Location = new System.Drawing.Point(7, 42);
			this.rBtnStarttypeSoft.Name = "rBtnStarttypeSoft";
			this.rBtnStarttypeSoft.Size = new System.Drawing.Size(155, 17);
			this.rBtnStarttypeSoft.TabIndex = 1;
			this.rBtnStarttypeSoft.TabStop = true;
			this.rBtnStarttypeSoft.Text = "Soft (on start of new period)";
			this.rBtnStarttypeSoft.UseVisualStyleBackColor = true;
			// 
			// rBtnStarttypeHard
			// 
			this.rBtnStarttypeHard.AutoSize = true;
			this.rBtnStarttypeHard.Checked = true;
			this.rBtnStarttypeHard.Location = new System.Drawing.Point(7, 19);
			this.rBtnStarttypeHard.Name = "rBtnStarttypeHard";
			this.rBtnStarttypeHard.Size = new System.Drawing.Size(111, 17);
			this.rBtnStarttypeHard.TabIndex = 0;
			this.rBtnStarttypeHard.TabStop = true;
			this.rBtnStarttypeHard.Text = "Hard (immediately)";
			this.rBtnStarttypeHard.UseVisualStyleBackColor = true;
			// 
			// txtBoxFirstPhase
			// 
			this.txtBoxFirstPhase.Location = new System.Drawing.Point(125, 125);
			this.txtBoxFirstPhase.Name = "txtBoxFirstPhase";
			this.txtBoxFirstPhase.Size = new System.Drawing.Size(100, 20);
			this.txtBoxFirstPhase.TabIndex = 4;
			this.txtBoxFirstPhase.Text = "0,2";
			// 
			// txtBoxTotalTime
			// 
			this.txtBoxTotalTime.Location = new System.Drawing.Point(125, 96);
			this.txtBoxTotalTime.Name = "txtBoxTotalTime";
			this.txtBoxTotalTime.Size = new System.Drawing.Size(100, 20);
			this.txtBoxTotalTime.TabIndex = 3;
			this.txtBoxTotalTime.Text = "1";
			// 
			// label6
			// 
			this.label6.AutoSize = true;
			this.label6.Location = new System.Drawing.Point(9, 128);
			this.label6.Name = "label6";
			this.label6.Size = new System.Drawing.Size(110, 13);
			this.label6.TabIndex = 2;
			this.label6.Text = "Signal first phase sec:";
			// 
			// label5
			// 
			this.label5.AutoSize = true;
			this.label5.Location = new System.Drawing.Point(9, 99);
			this.label5.Name = "label5";
			this.label5.Size = new System.Drawing.Size(106, 13);
			this.label5.TabIndex = 1;
			this.label5.Text = "Total signal time sec:";
			// 
			// groupBox4
			// 
			this.groupBox4.Controls.Add(this.rBtnStartLevelLow);
			this.groupBox4.Controls.Add(this.rBtnStartLevelHigh);
			this.groupBox4.Location = new System.Drawing.Point(6, 17);
			this.groupBox4.Name = "groupBox4";
			this.groupBox4.Size = new System.Drawing.Size(109, 67);
			this.groupBox4.TabIndex = 0;
			this.groupBox4.TabStop = false;
			this.groupBox4.Text = " Signal start level ";
			// 
			// rBtnStartLevelLow
			// 
			this.rBtnStartLevelLow.AutoSize = true;
			this.rBtnStartLevelLow.Location = new System.Drawing.Point(6, 42);
			this.rBtnStartLevelLow.Name = "rBtnStartLevelLow";
			this.rBtnStartLevelLow.Size = new System.Drawing.Size(45, 17);
			this.rBtnStartLevelLow.TabIndex = 1;
			this.rBtnStartLevelLow.Text = "Low";
			this.rBtnStartLevelLow.UseVisualStyleBackColor = true;
			// 
			// rBtnStartLevelHigh
			// 
			this.rBtnStartLevelHigh.AutoSize = true;
			this.rBtnStartLevelHigh.Checked = true;
			this.rBtnStartLevelHigh.Location = new System.Drawing.Point(6, 19);
			this.rBtnStartLevelHigh.Name = "rBtnStartLevelHigh";
			this.rBtnStartLevelHigh.Size = new System.Drawing.Size(47, 17);
			this.rBtnStartLevelHigh.TabIndex = 0;
			this.rBtnStartLevelHigh.TabStop = true;
			this.rBtnStartLevelHigh.Text = "High";
			this.rBtnStartLevelHigh.UseVisualStyleBackColor = true;
			// 
			// groupBox2
			// 
			this.groupBox2.Controls.Add(this.rBtnSynchronousOutput);
			this.groupBox2.Controls.Add(this.rBtnImmediateOutput);
			this.groupBox2.Location = new System.Drawing.Point(6, 77);
			this.groupBox2.Name = "groupBox2";
			this.groupBox2.Size = new System.Drawing.Size(147, 68);
			this.groupBox2.TabIndex = 12;
			this.groupBox2.TabStop = false;
			this.groupBox2.Text = " FO Configuration ";
			// 
			// rBtnSynchronousOutput
			// 
			this.rBtnSynchronousOutput.AutoSize = true;
			this.rBtnSynchronousOutput.Location = new System.Drawing.Point(12, 42);
			this.rBtnSynchronousOutput.Name = "rBtnSynchronousOutput";
			this.rBtnSynchronousOutput.Size = new System.Drawing.Size(120, 17);
			this.rBtnSynchronousOutput.TabIndex = 1;
			this.rBtnSynchronousOutput.Text = "Synchronous output";
			this.rBtnSynchronousOutput.UseVisualStyleBackColor = true;
			// 
			// rBtnImmediateOutput
			// 
			this.rBtnImmediateOutput.AutoSize = true;
			this.rBtnImmediateOutput.Checked = true;
			this.rBtnImmediateOutput.Location = new System.Drawing.Point(12, 19);
			this.rBtnImmediateOutput.Name = "rBtnImmediateOutput";
			this.rBtnImmediateOutput.Size = new System.Drawing.Size(106, 17);
			this.rBtnImmediateOutput.TabIndex = 0;
			this.rBtnImmediateOutput.TabStop = true;
			this.rBtnImmediateOutput.Text = "Immediate output";
			this.rBtnImmediateOutput.UseVisualStyleBackColor = true;
			// 
			// coBoxChannel
			// 
			this.coBoxChannel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.coBoxChannel.FormattingEnabled = true;
			this.coBoxChannel.Location = new System.Drawing.Point(75, 46);
			this.coBoxChannel.Name = "coBoxChannel";
			this.coBoxChannel.Size = new System.Drawing.Size(73, 21);
			this.coBoxChannel.TabIndex = 11;
			// 
			// label4
			// 
			this.label4.AutoSize = true;
			this.label4.Location = new System.Drawing.Point(8, 49);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(49, 13);
			this.label4.TabIndex = 10;
			this.label4.Text = "Channel:";
			this.label4.TextAlign = System.Drawing.ContentAlignment.TopRight;
			// 
			// btnResetSubdev
			// 
			this.btnResetSubdev.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.btnResetSubdev.Enabled = false;
			this.btnResetSubdev.Location = new System.Drawing.Point(512, 19);
			this.btnResetSubdev.Name = "btnResetSubdev";
			this.btnResetSubdev.Size = new System.Drawing.Size(105, 23);
			this.btnResetSubdev.TabIndex = 9;
			this.btnResetSubdev.Text = "Reset Subdevice";
			this.btnResetSubdev.UseVisualStyleBackColor = true;
			this.btnResetSubdev.Click += new System.EventHandler(this.btnResetSubdev_Click);
			// 
			// coBoxSubDevs
			// 
			this.coBoxSubDevs.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
			this.coBoxSubDevs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.coBoxSubDevs.FormattingEnabled = true;
			this.coBoxSubDevs.Location = new System.Drawing.Point(75, 19);
			this.coBoxSubDevs.Name = "coBoxSubDevs";
			this.coBoxSubDevs.Size = new System.Drawing.Size(431, 21);
			this.coBoxSubDevs.TabIndex = 8;
			this.coBoxSubDevs.SelectedIndexChanged += new System.EventHandler(this.coBoxSubDevs_SelectedIndexChanged);
			// 
			// label2
			// 
			this.label2.AutoSize = true;
			this.label2.Location = new System.Drawing.Point(8, 22);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(61, 13);
			this.label2.TabIndex = 7;
			this.label2.Text = "Subdevice:";
			this.label2.TextAlign = System.Drawing.ContentAlignment.TopRight;
			// 
			// FormMain
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(652, 486);
			this.Controls.Add(this.groupBox1);
			this.Controls.Add(this.textBoxInfo);
			this.Controls.Add(this.label3);
			this.Controls.Add(this.btnAbout);
			this.Controls.Add(this.btnClearHwInfo);
			this.Controls.Add(this.btnClose);
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.MinimumSize = new System.Drawing.Size(660, 440);
			this.Name = "FormMain";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "ME-iDS - Single Write Frequency";
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.FormMain_FormClosing);
			this.Shown += new System.EventHandler(this.FormMain_Shown);
			this.groupBox1.ResumeLayout(false);
			this.groupBox1.PerformLayout();
			this.groupBox3.ResumeLayout(false);
			this.groupBox3.PerformLayout();
			this.groupBox6.ResumeLayout(false);
			this.groupBox6.PerformLayout();
			this.groupBox5.ResumeLayout(false);
			this.groupBox5.PerformLayout();
			this.groupBox4.ResumeLayout(false);
			this.groupBox4.PerformLayout();
			this.groupBox2.ResumeLayout(false);
			this.groupBox2.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();

		}

		#endregion // Designer
	} // end class
} // namespace
