/*
 * Wraps a KeyDetectorGate device for the service-object layer. The constructor builds the device
 * from a communication and then a data carrier accessor over the device's inner device. Connecting
 * first swaps an "(auto)" serial port for a detected one, and configuration is accepted only as
 * KeyDetectorGateConfig. Keyboard-buffer reads switch keyboard emulation on for the read and back
 * off afterwards, and port status and output calls pass straight to the device. Firmware support
 * checks bootloader, application and script file names and gathers update files from a directory
 * against the device's reported versions; script files need a bootloader of 2.0.6 or later.
 */
namespace TorvoZo.Devices
{
    using System;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.IO;
    using System.Threading;
    using TorvoZo.Common.Time;
    using TorvoZo.Communications;
    using TorvoZo.Diagnostics;

    public class KeyDetectorGateDeviceSO : TicketReaderFamilyDeviceSO, IIOPortProvider
    {
        /// <summary>
        /// Initializes a new instance of the KeyDetectorGateDeviceSO class without a device.
        /// </summary>
        protected KeyDetectorGateDeviceSO()
        {
        }

        /// <summary>
        /// Initializes a new instance of the KeyDetectorGateDeviceSO class.
        /// </summary>
        public KeyDetectorGateDeviceSO(Communication comm)
        {
            // The device must be assigned first, because the next line reads _theDevice.Bll4Device
            // to build the data carrier accessor.
            base._theDevice = new KeyDetectorGate(comm);
            _bll4DataCarrierAccess = new Bll4DataCarrierAccess(_theDevice.Bll4Device);
        }

        private KeyDetectorGateConfig MyActiveConfig
        {
            // The cast throws if ActiveConfig holds another config type; ApplyConfig below refuses
            // any other type before handing it to the base class.
            get { return (KeyDetectorGateConfig)base.ActiveConfig; }
        }

        /// <summary>Raises the DeviceInitialized event. </summary>
        protected override void OnDeviceInitialized()
        {
            base.OnDeviceInitialized();
        }


        public override bool IsValidDeviceComm(Communication comm)
        {
            // Any non-null communication is accepted; its kind is not checked here.
            return (comm != null);
        }


        /// <summary>ドライバレベル(下層デバイス)にて、デバイスに対して接続を行います。</summary>
        protected override void BaseDeviceConnect()
        {
            Trace.Write("KeyDetectorGateDeviceSO.BaseDeviceConnect() entered", TraceLevel.None, "KDGate", "CDL");
            // For a non-serial communication the cast gives null, so detection is skipped and
            // Connect uses the existing properties.
            SerialProperties properties = _theDevice.InnermostCommunication.GetProperties() as SerialProperties;
            if (properties != null && properties.PortName.Equals("(auto)", StringComparison.OrdinalIgnoreCase))
            {
                // デバイスのポートが (auto:指定なし) である場合、デバイスポートを探し、見つかったらそれを指定する
                string port = TorvoZo.Devices.DeviceDetector.DetectKeyDetectorGateDevicePort();
                // If detection finds no port, the name stays "(auto)" and Connect is still
                // attempted.
                if (!string.IsNullOrEmpty(port))
                {
                    properties.PortName = port;
                    // The changed properties are written back so the detected port takes effect
                    // before Connect runs.
                    _theDevice.InnermostCommunication.ApplyProperties(properties);
                }
            }
            _theDevice.Connect();
            // The connected event follows a successful Connect only; if Connect throws, neither
            // the event nor the finished trace happens.
            this.OnDeviceConnected();
            Trace.Write("KeyDetectorGateDeviceSO.BaseDeviceConnect() finished", TraceLevel.None, "KDGate", "CDL");
        }

        /// <summary>
        /// Applies the passed configuration to the underlying devices.
        /// </summary>
        /// <param name="config"></param>
        /// <exception cref="ArgumentNullException">thrown when the passed config is unspecified.</exception>
        /// <exception cref="ArgumentException">thrown when the passed config is not a KeyDetectorGateConfig.</exception>
        protected override void ApplyConfig(DeviceConfig config)
        {
            if (config == null)
            {
                throw new ArgumentNullException("config", "config must not be a null instance");
            }

            KeyDetectorGateConfig c = config as KeyDetectorGateConfig;
            if (c == null)
            {
                throw new ArgumentException("Specified configuration must be of type KeyDetectorGateConfig", "config");
            }

            // The original reference goes to the base class once its type has been confirmed.
            base.ApplyConfig(config);
        }

        /// <summary>
        /// キーボードバッファを読み込む
        /// </summary>
        /// <param name="termination">一連の入力を完結する１文字</param>
        /// <param name="timeout">読み込み期間のタイムアウト (ms)</param>
        /// <returns>読み込み結果</returns>
        public byte[] ReadKeyboardBuffer(char termination, int timeout)
        {
            byte[] result = new byte[0];

            try
            {
                // USB キーボードのエミュレーションを有効にする
                ((KeyDetectorGate)this.BaseDevice).EnableKeyboardInput();
                var data = new List<byte>();

                // The loop keeps polling until TimeHelper reports that timeout milliseconds have
                // passed since this start time.
                DateTime start = DateTime.Now;
                do
                {
                    byte[] buf = ((KeyDetectorGate)this.BaseDevice).ReadKeyboardBuffer();
                    if (buf.Length > 0)
                    {
                        for (int i = 0; i < buf.Length; i++)
                        {
                            // 合成文字の可能性がある
                            data.Add(buf[i]);
                            // Only the low 8 bits of the char are compared, and this break leaves
                            // just the inner loop, so bytes after the terminator in the same read
                            // are dropped.
                            if (buf[i] == (byte)termination)
                            {   // 終端文字受信
                                break;
                            }
                        }
                        // data cannot be empty here, because buf held at least one byte and every
                        // byte up to the terminator was added; a terminator as the last added byte
                        // ends the outer loop.
                        if (data[data.Count - 1] == (byte)termination)
                        {   // 終端文字受信
                            break;
                        }
                        // A non-empty read skips the sleep, so the device is polled again at once;
                        // in a do-while, continue still evaluates the timeout condition.
                        continue;
                    }
                    // An empty poll waits 125 ms before trying again.
                    Thread.Sleep(125);
                }
                while (TimeHelper.IsTimeExpired(start, timeout) == false);

                // On timeout this returns whatever was gathered, which may lack the terminator or
                // be empty.
                result = data.ToArray();
            }
            finally
            {
                // USB キーボードのエミュレーションを無効にする
                ((KeyDetectorGate)this.BaseDevice).DisableKeyboardInput();
            }

            return result;
        }


        /// <summary>
        /// リーダーに接続されているセンサー類の状態（ゲートの全オープン・全クローズ、リーダーの蓋の開閉、カードの有無、アラームなど）を取得する。
        /// </summary>
        /// <returns>入力ポートの状態</returns>
        public InputPortStatus GetInputPortStatus()
        {
            return _theDevice.GetInputPortStatus();
        }

        /// <summary>
        /// 出力ポートを制御する
        /// </summary>
        /// <param name="port">1～3</param>
        public void SetOutputPort(int port, bool onOff, int duration)
        {
            // The documented port range 1 to 3 is not checked here; the values go straight to the
            // device.
            _theDevice.SetOutputPort(port, onOff, duration);
        }

        /// <summary>
        /// ファームウェア書き込み用のファイルフィルタを作成します。
        /// </summary>
        /// <returns>ファイルフィルタ</returns>
        public override FileFilterCollection CreateFirmwareFileNameFilter()
        {
            // Each ? matches one character, so firmware and bootloader names are KC plus six
            // characters, and script names are twelve characters.
            FileFilterCollection filter = new FileFilterCollection()
            {
                new FileFilter("KeyDetector.Gate firmware (KC*.o70)", "KC??????.o70"),
                new FileFilter("KeyDetector.Gate bootloader (KC*.b70)", "KC??????.b70"),
                new FileFilter("KeyDetector.Gate script (*.p70)", "????????????.p70"),
            };
            return filter;
        }

        /// <summary>
        /// ファイル名が適切かどうか正当性を確認する
        /// </summary>
        /// <param name="fileName">ファームウェアファイル名</param>
        public override bool IsFirmwareFileNameCorrect(string fileName)
        {
            bool result = false;
            // Only the file name is tested, not the directory part of the path.
            string baseFileName = Path.GetFileName(fileName);
            // The suffix test has no dot, so any name that ends in "b70" or "o70" passes if it
            // starts with KC; for example "KC123456.o70" is true and "XX123456.o70" is false.
            if (baseFileName.StartsWith("KC", StringComparison.OrdinalIgnoreCase) && baseFileName.EndsWith("b70", StringComparison.OrdinalIgnoreCase))
            {   // 拡張子 b70 (ブートローダー)
                result = true;
            }
            else if (baseFileName.StartsWith("KC", StringComparison.OrdinalIgnoreCase) && baseFileName.EndsWith("o70", StringComparison.OrdinalIgnoreCase))
            {   // 拡張子 o70 (アプリケーション)
                result = true;
            }
            else if (baseFileName.EndsWith("p70", StringComparison.OrdinalIgnoreCase))
            {   // 拡張子 p70 (スクリプト)
                result = true;
            }
            return result;
        }

        /// <summary>
        /// ファームウェアファイルを処理できるかどうか確認する
        /// </summary>
        /// <param name="fileName">ファームウェアファイル名</param>
        public override bool CanHandleFirmwareFile(string fileName)
        {
            return this.CanHandleFirmwareFileSD804(fileName);
        }

        /// <summary>
        /// ファームウェアファイルを処理できるかどうか確認する
        /// </summary>
        /// <param name="fileName">ファームウェアファイル名</param>
        private bool CanHandleFirmwareFileSD804(string fileName)
        {
            bool result = false;
            string baseFileName = Path.GetFileName(fileName);
            // Unlike IsFirmwareFileNameCorrect, no KC prefix is required here, but scripts also
            // depend on the bootloader version.
            if (baseFileName.EndsWith("b70", StringComparison.OrdinalIgnoreCase))
            {   // 拡張子 b70 (ブートローダー)
                result = true;
            }
            else if (baseFileName.EndsWith("o70", StringComparison.OrdinalIgnoreCase))
            {   // 拡張子 o70 (アプリケーション)
                result = true;
            }
            else if (baseFileName.EndsWith("p70", StringComparison.OrdinalIgnoreCase) &&
                _theDevice.BootloaderVersionInfo != null &&
                _theDevice.BootloaderVersionInfo.FwVersion >= new Version(2, 0, 6))
            {   // 拡張子 p70 (スクリプト)
                result = true;
            }
            return result;
        }

        /// <summary>
        /// ファームウェアファイルを収集する
        /// </summary>
        /// <param name="directoryName">ディレクトリ名</param>
        /// <param name="searchOption">検索オプション</param>
        /// <returns>ファームウェアファイル一覧</returns>
        public override Collection<FirmwareUpdate> CollectFirmwareUpdate(string directoryName, SearchOption searchOption)
        {
            // A null or empty name throws ArgumentNullException, and a name that does not point to
            // an existing directory throws ArgumentException.
            if (string.IsNullOrEmpty(directoryName))
            {
                throw new ArgumentNullException("directoryName");
            }
            if (Directory.Exists(directoryName) == false)
            {
                throw new ArgumentException("directoryName");
            }

            Collection<FirmwareUpdate> result = new Collection<FirmwareUpdate>();

            Collection<FirmwareUpdate> fwBootUpdate = new Collection<FirmwareUpdate>();
            if (_theDevice.BootloaderVersionInfo != null)
            {
                Version verBoot = _theDevice.BootloaderVersionInfo.FwVersion;
                // The bootloader version's minor part is raised by 9 before it is used for
                // comparison; for example 1.2.3 becomes 1.11.3.
                verBoot = new Version(verBoot.Major, verBoot.Minor + 9, verBoot.Build);
                fwBootUpdate = DeviceHelper.CollectFirmwareUpdate("KeyDetector.Gate Boot", "KC", "??????", ".b70", directoryName, searchOption, verBoot);
            }
            Collection<FirmwareUpdate> fwApplUpdate = new Collection<FirmwareUpdate>();
            if (_theDevice.ApplicationVersionInfo != null)
            {
                Version verAppl = _theDevice.ApplicationVersionInfo.FwVersion;
                // The application version is passed unchanged.
                fwApplUpdate = DeviceHelper.CollectFirmwareUpdate("KeyGetector.Gate Appl", "KC", "??????", ".o70", directoryName, searchOption, verAppl);
            }
            Collection<FirmwareUpdate> fwScriptUpdate = new Collection<FirmwareUpdate>();
            if (_theDevice.BootloaderVersionInfo != null && _theDevice.BootloaderVersionInfo.FwVersion >= new Version(2, 0, 6))
            {
                // If the device reports no script version, 0.0.0 is used for the comparison.
                Version verScript = new Version(0, 0, 0);
                if (_theDevice.ScriptPackageVersionInfo != null)
                {
                    verScript = _theDevice.ScriptPackageVersionInfo.FwVersion;
                }
                // Script files use wildcards for the prefix too, so any six-character prefix
                // matches.
                fwScriptUpdate = DeviceHelper.CollectFirmwareUpdate("KeyDetector.Gate Script", "??????", "??????", ".p70", directoryName, searchOption, verScript);
            }

            // Results are appended in a fixed order: bootloader, then application, then script,
            // with each group in the order DeviceHelper returned it.
            foreach (FirmwareUpdate fw in fwBootUpdate)
            {
                result.Add(fw);
            }
            foreach (FirmwareUpdate fw in fwApplUpdate)
            {
                result.Add(fw);
            }
            foreach (FirmwareUpdate fw in fwScriptUpdate)
            {
                result.Add(fw);
            }

            return result;
        }

        /// <summary>
        /// ファームウェアの更新対象になるかチェックする
        /// </summary>
        /// <param name="directoryName">検索対象のディレクトリ名</param>
        public override Collection<FirmwareUpdate> CheckFirmwareUpdate(string directoryName, SearchOption searchOption, bool useDirectoryVersion)
        {
            // The check is delegated to CheckFirmwareUpdateSD80x with the same arguments.
            return CheckFirmwareUpdateSD80x(directoryName, searchOption, useDirectoryVersion);
        }
    }
}
