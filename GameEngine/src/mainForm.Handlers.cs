/*
 * Event handlers for the main form's settings screen. They switch between the base and expert
 * layouts, patch or unpatch the selected game through its telemetry plug-in, and manage
 * auto-start, wind and logging options, port redirection and help panels. Most handlers copy a
 * control's value into the static Settings object and then call Settings.Save or
 * Settings.savePatches. Several of them skip saving while loadStartData is true, so filling the
 * controls at start-up does not write settings back. The game name is taken from gameCombo's text
 * with the "✱" marker removed, and that name is the key for lookups in Settings.plugins, gameDatas
 * and mayDeletePatchGames.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.IO;
using System.Linq;
using System.Net.Http;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using IWshRuntimeLibrary;
using Microsoft.CSharp.RuntimeBinder;
using File = System.IO.File;

namespace GameEngine
{
    public partial class mainForm : Form
    {
        void modeCombo_SelectedIndexChanged(object sender, EventArgs e)
		{
			// Index 1 is the expert layout. Any other index, including the reset to 0 below, takes
			// the base-layout branch.
			if (modeCombo.SelectedIndex == 1)
			{
				// Once enExpertMode is set, later switches to expert mode skip the password prompt
				// for the rest of the session.
				if (!enExpertMode)
				{
					// The prompt repeats until the typed text equals str2 or the dialog is closed
					// with any result other than OK. A wrong password shows the invalid-password
					// message and opens a fresh dialog.
					do
					{
						interPasswordForm interPasswordForm = new interPasswordForm();
						Settings.language.LoadLanguageToEnterPasswordForm(interPasswordForm);
						if (interPasswordForm.ShowDialog() == DialogResult.OK)
						{
							if (interPasswordForm.passwordText.Text == str2)
							{
								enExpertMode = true;
								break;
							}
							Thread.Sleep(100);
							MessageBoxShow(Settings.language.invalidPassword);
						}
						else
						{
							break;
						}
					}
					while (true);
				}
				if (enExpertMode)
				{
					patchGameButton.Visible = false;
					mainRedirectButton.Visible = (label70.Visible = ((axisPresetCombo.Visible = false)));
					advancedModePanel.Visible = true;
					baseModePanel.Visible = false;
					label56.Visible = true;
					procWindText.Visible = true;
					resetButton.Visible = true;
					presetsButton.Visible = true;
					label57.Visible = true;
					saveAxisExpertButton.Visible = (redirectButton.Visible = (button2.Visible = (button3.Visible = (gamePortText.Visible = true))));
				}
				else
				{
					// Setting SelectedIndex raises SelectedIndexChanged again. That re-entry runs
					// the base-layout branch, so a cancelled prompt ends in the normal layout.
					modeCombo.SelectedIndex = 0;
				}
			}
			else
			{
				// A game counts as unpatched only when it has a Plugin record whose path is
				// exactly "". A game with no record, or with the single-space path stored for
				// plug-ins that need no folder, gets the remove caption.
				bool unpatched = false;
				string gameName = gameCombo.Text.Replace("✱", "");
				mayDeletePatchCheck.Visible = false;
				Plugin plugin = Settings.plugins.Find((Plugin x) => x.gameName == gameName);
				if (plugin != null)
				{
					unpatched = (Settings.plugins.Find((Plugin x) => x.gameName == gameName).path == "");
				}
				if (unpatched)
				{
					patchGameButton.Text = "Настроить";
					patchGameButton.Visible = true;
					toolTipPatch.SetToolTip(patchGameButton, Settings.language.patchToolTip);
					mayDeletePatchCheck.Visible = false;
					patchGameButton.HoverColor = Color.FromArgb(231, 0, 43);
					patchGameButton.MainColor = Color.FromArgb(248, 0, 60);
					patchGameButton.MouseDownColor = Color.FromArgb(255, 9, 69);
					patchGameButton.Border = false;
				}
				else
				{
					patchGameButton.Text = "Удалить";
					patchGameButton.HoverColor = Color.FromArgb(66, 73, 97);
					patchGameButton.MainColor = Color.FromArgb(47, 52, 70);
					patchGameButton.MouseDownColor = Color.FromArgb(66, 73, 97);
					patchGameButton.Border = true;
					// The remove button is hidden for the "-" and "Default" entries. Otherwise it
					// shows only if the game is in mayDeletePatchGames or adminMode is on.
					patchGameButton.Visible = (gameCombo.Text != "-" && gameCombo.Text != "Default" && (Settings.mayDeletePatchGames.Contains(gameName) || adminMode));
					// The patched folder is added on a second tooltip line only when the path is
					// not blank after trimming. A path of " " therefore adds nothing.
					toolTipPatch.SetToolTip(patchGameButton, Settings.language.deletePatchToolTip + ((plugin == null|| !(plugin.path.Trim() != "")) ? "" : ("\n" + plugin.path)));
					mayDeletePatchCheck.Visible = adminMode;
				}
				// Setting Checked raises mayDeletePatchCheck_CheckedChanged when the value
				// changes, and that handler calls Settings.Save.
				mayDeletePatchCheck.Checked = Settings.mayDeletePatchGames.Contains(gameName);
				mainRedirectButton.Visible = (label70.Visible = ((axisPresetCombo.Visible = (gameCombo.Text != "-"))));
				advancedModePanel.Visible = false;
				baseModePanel.Visible = true;
				label56.Visible = false;
				procWindText.Visible = false;
				resetButton.Visible = false;
				button6.Visible = (gameCombo.Text != "-");
				presetsButton.Visible = false;
				label57.Visible = false;
				saveAxisExpertButton.Visible = (redirectButton.Visible = (button2.Visible = (button3.Visible = (gamePortText.Visible = false))));
			}
		}



		/// <summary>
		/// Each of the five model panel handlers ticks its own check box, clears the other four and
		/// stores its ModPl value in Settings.modelPlatform. The check boxes work as one exclusive
		/// choice, saved at once.
		/// </summary>
		void model2DofPanel_Click(object sender, EventArgs e)
		{
			this.model2DofCheck.Checked = true;
			this.model4DofCheck.Checked = false;
			this.model6DofCheck.Checked = false;
			this.model3DofCheck.Checked = false;
			this.model2DoftlCheck.Checked = false;
			Settings.modelPlatform = (int)ModPl.plM2;
			Settings.Save();
		}

		void model2DoftlPanel_MouseClick(object sender, EventArgs e)
		{
			this.model2DoftlCheck.Checked = true;
			this.model4DofCheck.Checked = false;
			this.model6DofCheck.Checked = false;
			this.model3DofCheck.Checked = false;
			this.model2DofCheck.Checked = false;
			Settings.modelPlatform = (int)ModPl.plM2M4;
			Settings.Save();
		}

		void model3DofPanel_MouseClick(object sender, EventArgs e)
		{
			this.model3DofCheck.Checked = true;
			this.model4DofCheck.Checked = false;
			this.model6DofCheck.Checked = false;
			this.model2DofCheck.Checked = false;
			this.model2DoftlCheck.Checked = false;
			Settings.modelPlatform = (int)ModPl.plM3;
			Settings.Save();
		}

		void model4DofPanel_MouseClick(object sender, EventArgs e)
		{
			this.model4DofCheck.Checked = true;
			this.model2DofCheck.Checked = false;
			this.model6DofCheck.Checked = false;
			this.model3DofCheck.Checked = false;
			this.model2DoftlCheck.Checked = false;
			Settings.modelPlatform = (int)ModPl.plM4;
			Settings.Save();
		}

		void model6DofproPanel_MouseClick(object sender, EventArgs e)
		{
			this.model6DofCheck.Checked = true;
			this.model4DofCheck.Checked = false;
			this.model2DofCheck.Checked = false;
			this.model3DofCheck.Checked = false;
			this.model2DoftlCheck.Checked = false;
			Settings.modelPlatform = (int)ModPl.plM6;
			Settings.Save();
		}

		/// <summary>
		/// A checked box puts a shortcut to the running executable in the user's Startup folder,
		/// with its own folder as the working directory. An unchecked box deletes that shortcut.
		/// </summary>
		void startWithWindowsCheck_CheckedChanged(object sender, EventArgs e)
		{
			this.startWithWindowsLab.ForeColor = (this.startWithWindowsCheck.Checked ? Color.White : Color.FromArgb(161, 165, 181));
			string folderPath = Environment.GetFolderPath(Environment.SpecialFolder.Startup);
			if (this.startWithWindowsCheck.Checked)
			{
				IWshRuntimeLibrary.WshShell wshShell = new IWshRuntimeLibrary.WshShell();
				IWshRuntimeLibrary.IWshShortcut wshShortcut = (IWshRuntimeLibrary.IWshShortcut)wshShell.CreateShortcut(folderPath + "\\2DOF Center.lnk");
				wshShortcut.TargetPath = Application.ExecutablePath;
				wshShortcut.Description = "";
				wshShortcut.WorkingDirectory = Path.GetDirectoryName(Application.ExecutablePath);
				wshShortcut.Save();
				// The return keeps the delete below from running on the checked path.
				return;
			}
			// Errors from deleting the shortcut are swallowed, so unticking never shows an error.
			try
			{
				File.Delete(folderPath + "\\2DOF Center.lnk");
			}
			catch
			{
			}
		}

		void redirectPortText_TextChanged(object sender, EventArgs e)
		{
			// Text that Convert.ToInt32 cannot parse, such as "" or "80a", leaves the previous
			// redirectPort in place. Settings are still saved afterwards.
			try
			{
				Settings.redirectPort = Convert.ToInt32(this.redirectPortText.Text.Trim());
			}
			catch
			{
			}
			if (!this.loadStartData)
			{
				Settings.Save();
			}
		}

		/// <summary>
		/// The value is stored on every tick of a drag, but it is saved only when the mouse is
		/// released.
		/// </summary>
		void windCoefTrack_ValueChanged(object sender, EventArgs e)
		{
			Settings.windCoefValue = this.windCoefTrack.Value;
		}

		void windCoefTrack_MouseUp(object sender, MouseEventArgs e)
		{
			Settings.Save();
		}

		/// <summary>
		/// button2 and button3 switch the six DOF labels between the dof1–dof6 and dof7–dof12
		/// captions. The axis data for the current game is saved first, then selectGameAxis reloads
		/// it. The second argument is 0 when axisAButton is active and 1 otherwise.
		/// </summary>
		void button2_Click_1(object sender, EventArgs e)
		{
			this.saveGameAxis(this.gameCombo.Text.Replace("✱", ""), this.axisAButton.active ? 0 : 1, false, null, null);
			// selectedColor against Gainsboro marks which of the two label pages is showing.
			this.button2.BackColor = selectedColor;
			this.button3.BackColor = Color.Gainsboro;
			this.label15.Text = Settings.language.dof1Lab;
			this.label20.Text = Settings.language.dof2Lab;
			this.label29.Text = Settings.language.dof3Lab;
			this.label34.Text = Settings.language.dof4Lab;
			this.label39.Text = Settings.language.dof5Lab;
			this.label44.Text = Settings.language.dof6Lab;
			this.selectGameAxis(this.gameCombo.Text.Replace("✱", ""), this.axisAButton.active ? 0 : 1, null, null);
		}

		void button3_Click(object sender, EventArgs e)
		{
			this.saveGameAxis(this.gameCombo.Text.Replace("✱", ""), this.axisAButton.active ? 0 : 1, false, null, null);
			this.button3.BackColor = selectedColor;
			this.button2.BackColor = Color.Gainsboro;
			this.label15.Text = Settings.language.dof7Lab;
			this.label20.Text = Settings.language.dof8Lab;
			this.label29.Text = Settings.language.dof9Lab;
			this.label34.Text = Settings.language.dof10Lab;
			this.label39.Text = Settings.language.dof11Lab;
			this.label44.Text = Settings.language.dof12Lab;
			this.selectGameAxis(this.gameCombo.Text.Replace("✱", ""), this.axisAButton.active ? 0 : 1, null, null);
		}

		void dirAxis1aDof1Panel_Paint(object sender, PaintEventArgs e)
		{
		}

		/// <summary>
		/// Guarded by loadStartData, so the initial assignment while the form loads does not
		/// trigger a save.
		/// </summary>
		void listenLocalCheck_CheckedChanged(object sender, EventArgs e)
		{
			Settings.listenLocalPackets = this.listenLocalCheck.Checked;
			if (!this.loadStartData)
			{
				Settings.Save();
			}
		}

		void gameCombo_DrawItem(object sender, DrawItemEventArgs e)
		{
		}

		/// <summary>
		/// Opens the redirect dialog with false as the second constructor argument.
		/// mainRedirectButton_Click opens the same form with true.
		/// </summary>
		void redirectButton_Click(object sender, EventArgs e)
		{
			string gameName = this.gameCombo.Text.Replace("✱", "");
			redirectForm redirectForm = new redirectForm(gameName, false);
			Settings.language.LoadLanguageToRedirectForm(redirectForm);
			redirectForm.ShowDialog();
		}

		/// <summary>
		/// Only a left click reacts. The label is disabled while getInfoVersion is awaited, so a
		/// second click cannot start another fetch.
		/// </summary>
		async void label75_MouseClick(object sender, MouseEventArgs e)
		{
			if (e.Button == MouseButtons.Left)
			{
				this.label75.Enabled = false;
				await getInfoVersion();
				this.label75.Enabled = true;
				versionInfoForm versionInfoForm = new versionInfoForm();
				Settings.language.LoadLanguageToVersionInfoForm(versionInfoForm);
				versionInfoForm.textBox1.Text = versionInfo;
				// If the user accepts, the main form hides, a waiting form appears and
				// downloadInstaller is called.
				if (versionInfoForm.ShowDialog() == DialogResult.OK)
				{
					base.Visible = false;
					this.waitingForm = new waitingForm();
					this.waitingForm.Show();
					downloadInstaller();
					// The loop runs 1001 times at 10 ms each, about ten seconds, with progress
					// values 0 to 1000. DoEvents keeps the hidden UI pumping messages while the
					// thread sleeps.
					for (int i = 0; i <= 1000; i++)
					{
						this.waitingForm.progressBar1.Value = i;
						Application.DoEvents();
						Thread.Sleep(10);
					}
				}
			}
		}

		void patchGameButton_Click(object sender, EventArgs e)
		{
			string game = gameCombo.Text.Replace("✱", "");
			// The plug-in is loaded as GameTelemetry loads it for a game session.
			Game_PluginAPI.IPlugin_Game plugin_game = GameTelemetry.LoadPlugin(game);
			// The button's caption is the state: "Настроить" means the game is not patched and
			// this click patches it, any other caption unpatches it.
			// modeCombo_SelectedIndexChanged and this method keep the caption in step with the
			// plugin path.
			if (patchGameButton.Text == "Настроить")
			{
				// Plug-ins that need a game folder get one from the folder browser. Cancelling the
				// browser leaves everything unchanged.
				if (plugin_game.RequiresPatchingPath)
				{
					if (folderBrowserDialog1.ShowDialog() == DialogResult.OK)
					{
						bool patched = false;
						try
						{
							// The folder is passed with a trailing backslash, along with the
							// loopback address. An exception shows a message and aborts before any
							// settings change.
							patched = plugin_game.PatchGame(folderBrowserDialog1.SelectedPath + "\\", "127.0.0.1");
						}
						catch
						{
							MessageBoxShow("Patching error");
							return;
						}
						if (!patched)
						{
							return;
						}
						Plugin plugin = Settings.plugins.Find((Plugin x) => x.gameName == game);
						// The same folder string with its trailing backslash is stored as the
						// plugin path, together with the process name and the memory-map and
						// memory-hook flags the plug-in reports.
						plugin.path = folderBrowserDialog1.SelectedPath + "\\";
						plugin.processName = plugin_game.ProcessName;
						plugin.enableMemoryMap = plugin_game.Enable_MemoryMap;
						plugin.enableMemoryHook = plugin_game.Enable_MemoryHook;
						Settings.savePatches();
						// After patching, the button stays visible only if the game is in
						// mayDeletePatchGames or adminMode is on.
						patchGameButton.Visible = (Settings.mayDeletePatchGames.Contains(game) || adminMode);
						mayDeletePatchCheck.Visible = adminMode;
						toolTipPatch.SetToolTip(patchGameButton, Settings.language.deletePatchToolTip + "\n" + plugin.path);
						patchGameButton.Text = "Удалить";
						patchGameButton.HoverColor = Color.FromArgb(66, 73, 97);
						patchGameButton.MainColor = Color.FromArgb(47, 52, 70);
						patchGameButton.MouseDownColor = Color.FromArgb(66, 73, 97);
						patchGameButton.Border = true;
						// The selected index leaves redIndexesGameCombo, and Invalidate repaints
						// the combo so the change shows at once.
						this.redIndexesGameCombo.Remove(this.gameCombo.SelectedIndex);
						this.gameCombo.Invalidate();
						return;
					}
				}
				else
				{
					// As with a folder, a false result aborts and no settings are changed.
					if (!plugin_game.PatchGame("", ""))
						return;
					Plugin plugin = Settings.plugins.Find((Plugin x) => x.gameName == game);
					// A single space marks the game as patched without a folder. It is not "", so
					// modeCombo treats the game as patched, yet it trims to empty, so no path is
					// added to the tooltip.
					plugin.path = " ";
					plugin.processName = plugin_game.ProcessName;
					plugin.enableMemoryMap = plugin_game.Enable_MemoryMap;
					plugin.enableMemoryHook = plugin_game.Enable_MemoryHook;
					// Only this folder-less branch changes the enabled state of button2 and
					// button3.
					this.button2.Enabled = false;
					this.button3.Enabled = true;
					Settings.savePatches();
					patchGameButton.Visible = (Settings.mayDeletePatchGames.Contains(game) || adminMode);
					mayDeletePatchCheck.Visible = adminMode;
					toolTipPatch.SetToolTip(patchGameButton, Settings.language.deletePatchToolTip);
					patchGameButton.Text = "Удалить";
					patchGameButton.HoverColor = Color.FromArgb(66, 73, 97);
					patchGameButton.MainColor = Color.FromArgb(47, 52, 70);
					patchGameButton.MouseDownColor = Color.FromArgb(66, 73, 97);
					patchGameButton.Border = true;
					this.redIndexesGameCombo.Remove(this.gameCombo.SelectedIndex);
					this.gameCombo.Invalidate();
					return;
				}
			}
			else
			{
				// Unpatching passes the stored path back to the plug-in. It then clears path and
				// processName but leaves the memory flags as they were. The index returns to
				// redIndexesGameCombo and the caption goes back to "Настроить".
				Plugin plugin = Settings.plugins.Find((Plugin x) => x.gameName == game);
				plugin_game.UnPatchGame(plugin.path);
				plugin.path = "";
				plugin.processName = "";
				Settings.savePatches();
				this.redIndexesGameCombo.Add(this.gameCombo.SelectedIndex);
				this.gameCombo.Invalidate();
				toolTipPatch.SetToolTip(patchGameButton, Settings.language.patchToolTip);
				patchGameButton.Text = "Настроить";
				patchGameButton.HoverColor = Color.FromArgb(231, 0, 43);
				patchGameButton.MainColor = Color.FromArgb(248, 0, 60);
				patchGameButton.MouseDownColor = Color.FromArgb(255, 9, 69);
				patchGameButton.Border = false;
				mayDeletePatchCheck.Visible = false;
			}
		}

		void mayDeletePatchCheck_CheckedChanged(object sender, EventArgs e)
		{
			string gameName = gameCombo.Text.Replace("✱", "");
			// The two checks keep mayDeletePatchGames free of duplicates and ignore a change that
			// already matches the list. The save runs either way.
			if (this.mayDeletePatchCheck.Checked && !Settings.mayDeletePatchGames.Contains(gameName))
			{
				Settings.mayDeletePatchGames.Add(gameName);
			}
			else if (!this.mayDeletePatchCheck.Checked && Settings.mayDeletePatchGames.Contains(gameName))
			{
				Settings.mayDeletePatchGames.Remove(gameName);
			}
			Settings.Save();
		}

		void textBox6_TextChanged(object sender, EventArgs e)
		{
		}

		/// <summary>
		/// Toggles the interface settings group. The nine interface buttons appear only when the
		/// group is open and adminMode is true, so closing the group always hides them.
		/// </summary>
		void interfaceSettingsButton_Click(object sender, EventArgs e)
		{
			this.groupBox1.Visible = !this.groupBox1.Visible;
			bool visible = this.groupBox1.Visible && adminMode;
			this.interface8Button.Visible = visible;
			this.interface7Button.Visible = visible;
			this.interface6Button.Visible = visible;
			this.interface5Button.Visible = visible;
			this.interface4Button.Visible = visible;
			this.interface3Button.Visible = visible;
			this.interface2Button.Visible = visible;
			this.interface1Button.Visible = visible;
			this.interface0Button.Visible = visible;
			this.toolTips[12].SetToolTip(this.interfaceSettingsButton, this.groupBox1.Visible ? Settings.language.closeInterfaceSettingToolTip : Settings.language.openInterfaceSettingToolTip);
		}

		/// <summary>
		/// Builds a closed path with quarter-circle corners of the given radius. For bounds
		/// (0,0,100,50) with radius 10, the corner square is 20×20. The arcs are drawn at X=0/Y=0,
		/// then X=80, then Y=30, then X back to 0, going clockwise from the top-left corner.
		/// </summary>
		public static GraphicsPath RoundedRect(Rectangle bounds, int radius)
		{
			int diameter = radius * 2;
			Size size = new Size(diameter, diameter);
			Rectangle rect = new Rectangle(bounds.Location, size);
			GraphicsPath graphicsPath = new GraphicsPath();
			// A zero radius gives a plain rectangle, so no zero-size arc square is built.
			if (radius == 0)
			{
				graphicsPath.AddRectangle(bounds);
				return graphicsPath;
			}
			graphicsPath.AddArc(rect, 180f, 90f);
			rect.X = bounds.Right - diameter;
			graphicsPath.AddArc(rect, 270f, 90f);
			rect.Y = bounds.Bottom - diameter;
			graphicsPath.AddArc(rect, 0f, 90f);
			rect.X = bounds.Left;
			graphicsPath.AddArc(rect, 90f, 90f);
			graphicsPath.CloseFigure();
			return graphicsPath;
		}

		void label67_Click(object sender, EventArgs e)
		{
		}

		void comUserCombo_SelectedIndexChanged(object sender, EventArgs e)
		{
		}

		/// <summary>
		/// The device pictures, labels and image buttons are shown only while the manual devices
		/// panel is hidden, and hidden while it is open.
		/// </summary>
		void button4_Click(object sender, EventArgs e)
		{
			this.manualDevicesPanel.Visible = !this.manualDevicesPanel.Visible;
			bool visible = !this.manualDevicesPanel.Visible;
			this.dev6Picture.Visible = (this.dev6Label.Visible = visible);
			this.dev5Label.Visible = visible;
			this.dev5Picture.Visible = visible;
			this.dev4Label.Visible = visible;
			this.dev4Picture.Visible = visible;
			this.dev3Label.Visible = visible;
			this.dev3Picture.Visible = visible;
			this.dev2Label.Visible = visible;
			this.dev2Picture.Visible = visible;
			this.dev1Label.Visible = visible;
			this.dev1Picture.Visible = visible;
			this.dev6ImageButton.Visible = visible;
			this.dev5ImageButton.Visible = visible;
			this.dev4ImageButton.Visible = visible;
			this.dev3ImageButton.Visible = visible;
			this.dev2ImageButton.Visible = visible;
			this.dev1ImageButton.Visible = visible;
			// The icon swaps between the settings image and the back image, each with its own size
			// and offset inside the button.
			if (!this.manualDevicesPanel.Visible)
			{
				this.button4.butActiveImage = (this.button4.butImage = Properties.Resources.settings);
				this.button4.imageSize = new Size(20, 20);
				this.button4.imagePoint = new Point(5, 5);
			}
			else
			{
				this.button4.butActiveImage = (this.button4.butImage = Properties.Resources.back111);
				this.button4.imageSize = new Size(15, 12);
				this.button4.imagePoint = new Point(7, 9);
			}
			this.button4.Invalidate();
			this.toolTips[11].SetToolTip(this.button4, this.manualDevicesPanel.Visible ? Settings.language.closeInterfaceSettingToolTip : Settings.language.openInterfaceSettingToolTip);
		}

		void button4_MouseMove(object sender, MouseEventArgs e)
		{
		}

		void button4_MouseLeave(object sender, EventArgs e)
		{
		}

		/// <summary>
		/// The hover image depends on whether the settings group is open: the back image when open,
		/// the settings image when closed. MouseLeave restores the non-hover version of the same
		/// choice.
		/// </summary>
		void interfaceSettingsButton_MouseMove(object sender, MouseEventArgs e)
		{
			this.interfaceSettingsButton.BackgroundImage = (this.groupBox1.Visible ? Properties.Resources.back_over3 : Properties.Resources.settings_over2);
		}

		void interfaceSettingsButton_MouseLeave(object sender, EventArgs e)
		{
			this.interfaceSettingsButton.BackgroundImage = (this.groupBox1.Visible ? Properties.Resources.back : Properties.Resources.settings2);
		}

		void button6_MouseMove(object sender, MouseEventArgs e)
		{
			this.button6.BackgroundImage = (this.gameInfoPanel.Visible ? Properties.Resources.back_over3 : Properties.Resources.question_over);
		}

		void button6_MouseLeave(object sender, EventArgs e)
		{
			this.button6.BackgroundImage = (this.gameInfoPanel.Visible ? Properties.Resources.back : Properties.Resources.question);
		}

		/// <summary>
		/// Opening the game info panel loads the help images for the current game. Closing it hides
		/// the five description buttons. While the panel is open, the redirect, preset and
		/// save-axis controls are hidden.
		/// </summary>
		void button6_Click(object sender, EventArgs e)
		{
			this.gameInfoPanel.Visible = !this.gameInfoPanel.Visible;
			if (this.gameInfoPanel.Visible)
			{
				this.LoadHelpImages(this.gameCombo.Text.Replace("✱", ""));
			}
			else
			{
				this.descGameButton1.Visible = (this.descGameButton2.Visible = (this.descGameButton3.Visible = (this.descGameButton4.Visible = (this.descGameButton5.Visible = false))));
			}
			this.toolTipDescGame.SetToolTip(this.button6, this.gameInfoPanel.Visible ? Settings.language.closeDescriptionGameToolTip : Settings.language.openDescriptionGameToolTip);
			if (!this.gameInfoPanel.Visible)
			{
				this.button6.butImage = Properties.Resources.quest2;
				this.button6.imagePoint = new Point(8, 5);
				this.button6.imageSize = new Size(10, 16);
			}
			else
			{
				this.button6.butImage = Properties.Resources.back111;
				this.button6.imagePoint = new Point(5, 7);
				this.button6.imageSize = new Size(15, 12);
			}
			this.mainRedirectButton.Visible = (this.label70.Visible = ((this.axisPresetCombo.Visible = (this.saveAxisButton.Visible = !this.gameInfoPanel.Visible))));
		}

		void descGameButton1_Click(object sender, EventArgs e)
		{
			// Each of the five buttons shows the picture of its own number.
			int i = Math.Max(0, Array.IndexOf(new object[] { descGameButton1, descGameButton2, descGameButton3, descGameButton4, descGameButton5 }, sender));
			this.descGameButton1.SetActive(i == 0);
			this.descGameButton2.SetActive(i == 1);
			this.descGameButton3.SetActive(i == 2);
			this.descGameButton4.SetActive(i == 3);
			this.descGameButton5.SetActive(i == 4);
			base.Refresh();
			// A picture that fits within 546×296 is centred, and a larger one is stretched. If
			// there is no picture at index i, the layout becomes Stretch and the background is
			// cleared.
			this.helpGamePicture.BackgroundImageLayout = ((this.helpGameImages.Count > i && this.helpGameImages[i].Width <= 546 && this.helpGameImages[i].Height <= 296) ? ImageLayout.Center : ImageLayout.Stretch);
			this.helpGamePicture.BackgroundImage = ((this.helpGameImages.Count > i) ? this.helpGameImages[i] : null);
		}

		void mainRedirectButton_Click(object sender, EventArgs e)
		{
			string gameName = gameCombo.Text.Replace("✱", "");
			AxisGameData axisGameData = Settings.gameDatas.Find(x => x.gameName == gameName);
			redirectForm redirectForm = new redirectForm(gameName, true);
			this.toolTips[16].SetToolTip(redirectForm.label1, Settings.language.gamePort_ToolTip);
			this.toolTips[17].SetToolTip(redirectForm.button1, Settings.language.addRedirectPort_ToolTip);
			// The dialog starts with the game's saved port. The new port is parsed and saved only
			// when the dialog returns OK.
			redirectForm.gamePort.Text = axisGameData.gamePort.ToString();
			Settings.language.LoadLanguageToRedirectForm(redirectForm);
			if (redirectForm.ShowDialog() == DialogResult.OK)
			{
				axisGameData.gamePort = Convert.ToInt32(redirectForm.gamePort.Text);
				Settings.Save();
			}
			// Whatever the dialog result, the button's active state is set from whether
			// userRedirectDatas holds an entry for this game.
			if (Settings.userRedirectDatas.Find(x => x.gameName == gameName) != null)
			{
				this.mainRedirectButton.SetActive(true);
			}
			else
			{
				this.mainRedirectButton.SetActive(false);
			}
			this.mainRedirectButton.Refresh();
		}

		void mainRedirectButton_MouseMove(object sender, MouseEventArgs e)
		{
		}

		void mainRedirectButton_MouseLeave(object sender, EventArgs e)
		{
		}

		void mainRedirectButton_Paint(object sender, PaintEventArgs e)
		{
		}

		void saveInterfaceUserButton_Click(object sender, EventArgs e)
		{
			// The chosen port is read before selectInterface runs. It is written back into both
			// combos before saveInterfaceData, so the saved data uses the user's pick.
			string comPort = this.comUserCombo.Text;
			// "-" means no port, so the platform model is reset to none. Any real port needs a
			// model chosen first, otherwise a message is shown and nothing is saved.
			if (comPort == "-")
			{
				Settings.modelPlatform = (int)ModPl.plNone;
			}
			else if (Settings.modelPlatform == (int)ModPl.plNone)
			{
				MessageBoxShow("Выберите модель платформы!");
				return;
			}
			this.selectInterface((int)Inters.main, null);
			this.comCombo.Text = (this.comUserCombo.Text = comPort);
			this.saveInterfaceData((int)Inters.main, null);
			MessageBoxShow(Settings.language.dataSaved);
		}

		void shutdownCentNumeric_ValueChanged(object sender, EventArgs e)
		{
			// The cast to int drops any fractional part of the numeric value.
			Settings.shutdownValue = (int)this.shutdownCentNumeric.Value;
			if (!this.loadStartData)
			{
				Settings.Save();
			}
		}

		void pictureBox3_Click(object sender, EventArgs e)
		{
			Process.Start(Path.GetDirectoryName(Application.ExecutablePath) + "\\SetUp\\Helps\\manual_2DOF_Center.pdf");
		}

		void groupBox4_SizeChanged(object sender, EventArgs e)
		{
			// The help label keeps an 18-pixel horizontal and 25-pixel vertical margin. A 300×200
			// group box gives a 282×175 maximum size.
			this.axisHelpLabel.MaximumSize = new Size(this.groupBox4.Size.Width - 18, this.groupBox4.Size.Height - 25);
		}

		/// <summary>
		/// The test tracks show their value offset by 100. A value of 150 shows "50", and 0 shows
		/// "-100".
		/// </summary>
		void rollTestTrack_ValueChanged()
		{
			this.rollTestText.Text = (this.rollTestTrack.Value - 100).ToString();
		}

		void pitchTestTrack_ValueChanged()
		{
			this.pitchTestText.Text = (this.pitchTestTrack.Value - 100).ToString();
		}

		void heaveTestTrack_ValueChanged()
		{
			this.heaveTestText.Text = (this.heaveTestTrack.Value - 100).ToString();
		}

		void yawTestTrack_ValueChanged()
		{
			this.yawTestText.Text = (this.yawTestTrack.Value - 100).ToString();
		}

		void swayTestTrack_ValueChanged()
		{
			this.swayTestText.Text = (this.swayTestTrack.Value - 100).ToString();
		}

		void surgeTestTrack_ValueChanged()
		{
			this.surgeTestText.Text = (this.surgeTestTrack.Value - 100).ToString();
		}

		void turnOnTestButton_Paint(object sender, PaintEventArgs e)
		{
		}

		/// <summary>
		/// Ticking either wind check box calls its setEnabled method, which unticks the other one,
		/// so at most one wind mode is ticked. Unticking a box directly does not tick the other
		/// one, so both can end up unticked.
		/// </summary>
		void windConstPanelCheck_CheckedChanged(object sender, EventArgs e)
		{
			Settings.windConst = this.windConstPanelCheck.Checked;
			if (this.windConstPanelCheck.Checked) setEnabledWindConst();
			if (!this.loadStartData) Settings.Save();
		}

		void windFromGamePanelCheck_CheckedChanged(object sender, EventArgs e)
		{
			Settings.windFromGame = this.windFromGamePanelCheck.Checked;
			if (this.windFromGamePanelCheck.Checked) setEnabledWindFromGame();
			if (!this.loadStartData) Settings.Save();
		}

		/// <summary>
		/// The threshold is stored but not saved here. It is written out by the next Settings.Save.
		/// </summary>
		void windPorogTrack_ValueChanged()
		{
			Settings.windPorog = this.windPorogTrack.Value;
		}

		void logCheck_CheckedChanged(object sender, EventArgs e)
		{
			Settings.logging = this.logCheck.Checked;
			if (!this.loadStartData) Settings.Save();
		}

		void windCoefAlwaysTrack_ValueChanged()
		{
			Settings.windCoefAlwaysValue = this.windCoefAlwaysTrack.Value;
		}

		void windCoefAlwaysTrack_MouseUp(object sender, MouseEventArgs e)
		{
		}

		/// <summary>
		/// The parameterless ValueChanged and TrackMouseUp handlers do the same job as the
		/// event-signature pair above: store on every change, save on release.
		/// </summary>
		void windCoefTrack_ValueChanged()
		{
			Settings.windCoefValue = this.windCoefTrack.Value;
		}

		void windCoefTrack_TrackMouseUp()
		{
			Settings.Save();
		}

		void instructionButton_Click(object sender, EventArgs e)
		{
			Process.Start(Path.GetDirectoryName(Application.ExecutablePath) + "\\SetUp\\Helps\\manual_2DOF_Center.pdf");
		}

		/// <summary>
		/// Wind-from-game mode: the coefficient and threshold tracks are enabled, and the constant
		/// check box and its track are turned off.
		/// </summary>
		void setEnabledWindFromGame()
		{
			this.label68.ForeColor = (this.label95.ForeColor = (this.label96.ForeColor = Color.White));
			this.label69.ForeColor = (this.label88.ForeColor = (this.label89.ForeColor = Color.FromArgb(161, 165, 181)));
			this.label90.ForeColor = (this.label91.ForeColor = (this.label93.ForeColor = (this.label94.ForeColor = Color.White)));
			// Unticking windConstPanelCheck raises its handler, which stores windConst as false.
			// Re-ticking windFromGamePanelCheck raises no event when it is already ticked, so the
			// call made from its own handler does not recurse.
			this.windConstPanelCheck.Checked = false;
			this.windPorogTrack.Enabled = true;
			this.windFromGamePanelCheck.Checked = true;
			this.windCoefTrack.Enabled = true;
			this.windCoefAlwaysTrack.Enabled = false;
		}

		/// <summary>
		/// Constant-wind mode: only the always-on coefficient track is enabled, and the threshold
		/// and game coefficient tracks are disabled. Their labels turn grey and the from-game check
		/// box is unticked, which raises its handler and stores windFromGame as false.
		/// </summary>
		void setEnabledWindConst()
		{
			this.label69.ForeColor = (this.label88.ForeColor = (this.label89.ForeColor = Color.White));
			this.label68.ForeColor = Color.FromArgb(161, 165, 181);
			this.label90.ForeColor = (this.label91.ForeColor = (this.label93.ForeColor = (this.label94.ForeColor = (this.label95.ForeColor = (this.label96.ForeColor = Color.FromArgb(161, 165, 181))))));
			this.windFromGamePanelCheck.Checked = false;
			this.windPorogTrack.Enabled = false;
			this.windConstPanelCheck.Checked = true;
			this.windCoefTrack.Enabled = false;
			this.windCoefAlwaysTrack.Enabled = true;
		}
	}
}
