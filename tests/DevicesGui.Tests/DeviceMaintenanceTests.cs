using System;
using System.Linq;
using System.Windows.Forms;
using TorvoZo.Devices;
using TorvoZo.Devices.Gui;
using Xunit;

namespace DevicesGui.Tests
{
    public class DeviceMaintenanceTests
    {
        [Fact]
        public void CommandLineSelectsTheDeviceAndItsPortFromTheListsAndConnects()
        {
            using (DeviceMaintenanceForm form = new DeviceMaintenanceForm(new[] { "cox70tx", "lpt3" }))
            {
                ComboBox types = Find<ComboBox>(form, "cmbDeviceType");
                ComboBox ports = Find<ComboBox>(form, "cmbDevicePort");
                Assert.Equal("Cox70TX", types.SelectedItem.ToString());
                Assert.Equal(new[] { "LPT1", "LPT2", "LPT3", "LPT4" }, ports.Items.Cast<object>().Select(i => i.ToString()));
                Assert.Equal("LPT3", ports.SelectedItem.ToString());
                // no coder on this port: the device reports itself not online, so nothing is offered
                Assert.NotEqual(string.Empty, Find<TextBox>(form, "textBoxPowerState").Text);
                Assert.False(Find<Button>(form, "buttonDownload").Enabled);
                Assert.False(Find<Button>(form, "buttonStartCleaningCycle").Enabled);
                form.Close();
            }
        }

        [Fact]
        public void CoderOnAPortThatThePortSettingsPlaceAtItsStandInConnectsAndTakesItsFirmware()
        {
            string root = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "DevicesGuiTests" + System.Diagnostics.Process.GetCurrentProcess().Id);
            System.IO.Directory.CreateDirectory(System.IO.Path.Combine(root, "Ini"));
            string installed = Environment.GetEnvironmentVariable("G7PATH");
            System.Net.Sockets.TcpListener coder = Cox70TxCoder.Program.Listen(0, System.IO.Path.Combine(root, "ticket.pbm"), new Bll4StandIn.Bll4Module());
            System.IO.File.WriteAllText(System.IO.Path.Combine(root, "Ini", "Ports.ini"),
                "[Ports]\nLPT2=127.0.0.1:" + ((System.Net.IPEndPoint)coder.LocalEndpoint).Port + "\n");
            string firmware = System.IO.Path.Combine(root, "TX041300.x70");
            System.IO.File.WriteAllText(firmware, "S00600004844521B\r\nS9030000FC\r\n");
            Environment.SetEnvironmentVariable("G7PATH", root);
            var written = new System.Collections.Concurrent.ConcurrentBag<int>();
            try
            {
                using (DeviceMaintenanceForm form = new DeviceMaintenanceForm(new string[0]))
                {
                    form.Show();
                    ComboBox types = Find<ComboBox>(form, "cmbDeviceType");
                    types.SelectedItem = types.Items.Cast<object>().Single(i => i.ToString() == "Cox70TX");
                    ComboBox ports = Find<ComboBox>(form, "cmbDevicePort");
                    ports.SelectedItem = ports.Items.Cast<object>().Single(i => i.ToString() == "LPT2");

                    // The coder's events come on pool threads; the windows take them on their own.
                    TextBox state = Find<TextBox>(form, "textBoxPowerState");
                    state.TextChanged += delegate { written.Add(System.Threading.Thread.CurrentThread.ManagedThreadId); };
                    Find<Button>(form, "buttonConnect").PerformClick();

                    // The coder's state comes in as its status events arrive.
                    AwaitState(state);
                    Assert.True(Find<Button>(form, "buttonDownload").Enabled);
                    form.Close();
                }
                Device device = DeviceFactory.CreateDevice(DeviceConfigFactory.CreateDeviceConfig(DeviceType.Cox70Tx, "LPT2"));
                device.Initialize(DeviceInitializeOptions.None);
                try
                {
                    Assert.True(device.Claim(3000));
                    using (FirmwareUpdateForm dlg = new FirmwareUpdateForm(device, firmware, null))
                    {
                        Find<Label>(dlg, "lblProgress").TextChanged += delegate { written.Add(System.Threading.Thread.CurrentThread.ManagedThreadId); };
                        Assert.Equal(DialogResult.OK, dlg.ShowDialog());
                    }
                    Assert.Equal(new[] { System.Threading.Thread.CurrentThread.ManagedThreadId }, written.Distinct());
                }
                finally
                {
                    device.Shutdown();
                }
            }
            finally
            {
                Environment.SetEnvironmentVariable("G7PATH", installed);
                coder.Stop();
            }
        }

        [Fact]
        public void PortWithoutNumberAfterItsPrefixIsRefused()
        {
            Assert.Throws<FormatException>(() => new DeviceMaintenanceForm(new[] { "KeyDetector", "COMx" }));
        }

        /// <summary>
        /// Runs the maintenance window as the program does, in the message loop of a thread of its
        /// own, in an application domain of its own whose threads alone meet the windows: windows
        /// that stop answering hold up that domain's X connection, not the other tests'.
        /// </summary>
        public class SimulatorDriver : MarshalByRefObject
        {
            [System.Runtime.InteropServices.DllImport("libc")]
            private static extern void _exit(int status);

            /// <summary>
            /// Connects the Coder Simulator, clicks its window's Offline and Online buttons in turn on
            /// the thread that owns that window, and closes the maintenance window; gives what the
            /// windows showed, or null when they stopped answering within the time limit.
            /// </summary>
            public string[] Run(int clicks, TimeSpan limit)
            {
                var shown = new System.Collections.Generic.List<string>();
                var driving = new System.Threading.Thread(() =>
                {
                    try
                    {
                        Drive(clicks, shown);
                    }
                    catch (Exception e)
                    {
                        shown.Add(e.ToString());
                    }
                });
                driving.IsBackground = true;
                driving.Start();
                if (driving.Join(limit))
                {
                    return shown.ToArray();
                }
                // The hung threads can't be ended, and the runtime waits for them at the process's
                // end: the runner ends there, once it has written its results, with the failure.
                AppDomain.CurrentDomain.ProcessExit += delegate { _exit(1); };
                return null;
            }

            private static void Drive(int clicks, System.Collections.Generic.List<string> shown)
            {
                DeviceMaintenanceForm form = null;
                var opened = new System.Threading.ManualResetEvent(false);
                var loop = new System.Threading.Thread(() =>
                {
                    form = new DeviceMaintenanceForm(new string[0]);
                    form.Shown += delegate { opened.Set(); };
                    Application.Run(form);
                });
                loop.SetApartmentState(System.Threading.ApartmentState.STA);
                loop.IsBackground = true;
                loop.Start();
                opened.WaitOne();
                form.Invoke((MethodInvoker)delegate
                {
                    ComboBox types = Find<ComboBox>(form, "cmbDeviceType");
                    types.SelectedItem = types.Items.Cast<object>().Single(i => i.ToString() == "Coder Simulator");
                    shown.Add(Find<ComboBox>(form, "cmbDevicePort").SelectedItem.ToString());
                    Find<Button>(form, "buttonConnect").PerformClick();
                });
                Func<string> state = () => (string)form.Invoke((Func<string>)(() => Find<TextBox>(form, "textBoxPowerState").Text));
                for (int i = 0; i < 50 && state() != "Normal / Online / Idle"; i++)
                {
                    System.Threading.Thread.Sleep(100);
                }
                shown.Add(state());
                form.Invoke((MethodInvoker)delegate
                {
                    shown.Add(Find<TextBox>(form, "textBoxName").Text);
                    shown.Add(Find<Button>(form, "buttonDownload").Enabled.ToString());
                    shown.Add(Find<Button>(form, "buttonStartCleaningCycle").Enabled.ToString());
                });

                CoderSimulatorForm simulator = (CoderSimulatorForm)form.Invoke((Func<CoderSimulatorForm>)(() => Application.OpenForms.OfType<CoderSimulatorForm>().Single()));
                for (int i = 0; i < clicks; i++)
                {
                    string button = i % 2 == 0 ? "btnPowerStateOffline" : "btnPowerStateOnline";
                    simulator.Invoke((MethodInvoker)(() => ((RadioButton)simulator.Controls.Find(button, true).Single()).PerformClick()));
                    shown.Add(state());
                }
                simulator.Invoke((MethodInvoker)delegate
                {
                    ListBox actions = (ListBox)simulator.Controls.Find("lsbActions", true).Single();
                    shown.Add(actions.Items[actions.Items.Count - 1].ToString());
                    int rows = actions.ClientSize.Height / actions.ItemHeight;
                    shown.Add(actions.TopIndex + rows >= actions.Items.Count ? "newest in sight" : "newest out of sight");
                });

                form.BeginInvoke((MethodInvoker)form.Close);
                shown.Add(loop.Join(10000) && simulator.IsDisposed ? "closed" : "open");
            }
        }

        [Fact]
        public void SimulatorConnectsFromTheFormShowsItsStateAndFollowsOfflineOnlineClicksOnItsWindow()
        {
            AppDomain domain = AppDomain.CreateDomain("Simulator", null, AppDomain.CurrentDomain.SetupInformation);
            SimulatorDriver driver = (SimulatorDriver)domain.CreateInstanceAndUnwrap(typeof(SimulatorDriver).Assembly.FullName, typeof(SimulatorDriver).FullName);
            string[] shown = driver.Run(40, TimeSpan.FromSeconds(60));
            // Windows that hang fail the test here; their domain, whose threads can't be ended, is left.
            Assert.True(shown != null, "the maintenance and simulator windows stopped answering");
            AppDomain.Unload(domain);

            var expected = new System.Collections.Generic.List<string> { "None", "Normal / Online / Idle", "Coder Simulator with GUI", "True", "True" };
            for (int i = 0; i < 40; i++)
            {
                expected.Add(i % 2 == 0 ? "OffOrOffline" : "Normal / Online / Idle");
            }
            expected.AddRange(new[] { "Event \"Power State Changed\" with value  'Online'  raised.", "newest in sight", "closed" });
            Assert.Equal(expected, shown);
        }

        [Fact]
        public void FirmwareUpdateFormTakesTheFileToTheDevicesUpdateCall()
        {
            Device simulator = DeviceFactory.CreateDevice(new CoderSimulatorConfig());
            using (FirmwareUpdateForm dlg = new FirmwareUpdateForm(simulator, "TX020103.x70", null))
            {
                Assert.Equal(DialogResult.OK, dlg.ShowDialog());
            }

            // a device without firmware update is left alone and the dialog answers No
            Device printer = DeviceFactory.CreateDevice(new WindowsPrinterConfig());
            using (FirmwareUpdateForm dlg = new FirmwareUpdateForm(printer, "TX020103.x70", null))
            {
                Assert.Equal(DialogResult.No, dlg.ShowDialog());
            }
        }

        [Fact]
        public void ConfigFactoryPutsThePortWhereTheModelTakesIt()
        {
            WindowsPrinterConfig printer = (WindowsPrinterConfig)DeviceConfigFactory.CreateDeviceConfig(DeviceType.WindowsPrinter, "Office");
            Assert.Equal("Office", printer.PrinterName);
            Assert.Equal("COM4", ((KeyDetectorDuoConfig)DeviceConfigFactory.CreateDeviceConfig(DeviceType.KeyDetectorDuo, "COM4")).PortName);
            Assert.Null(DeviceConfigFactory.CreateDeviceConfig(DeviceType.SerialNumberInputGui, "COM1"));
        }

        /// <summary>Runs the window's queue, where the device's events come in, until it shows the device online.</summary>
        private static void AwaitState(TextBox state)
        {
            for (int i = 0; i < 50 && state.Text != "Normal / Online / Idle"; i++)
            {
                Application.DoEvents();
                System.Threading.Thread.Sleep(100);
            }
            Assert.Equal("Normal / Online / Idle", state.Text);
        }

        private static T Find<T>(Form form, string name) where T : Control
        {
            return (T)form.Controls.Find(name, false).Single();
        }
    }
}
