/*
 * Shows the cash desk trace for a login and lets the user clear it or mail it to a configured
 * feedback address. FilePath caches the HTML trace path from TraceServiceManager, and
 * ClearTraceData marks that cache stale. SendTraceByMail checks the mail configuration and builds
 * a message whose attachments are gzip copies written to the temp folder by
 * GetCompressedFilePaths. It then sends the message, reports the outcome in a message box and
 * deletes the temporary files whether or not the send succeeded. The icon and image loaded at
 * construction are released in Dispose.
 */
using System;
using Torvozo.Application;
using Torvozo.CashDeskPresentationLayer;
using Torvozo.CashDeskServices;
using Torvozo.Services;
using Torvozo.Internationalization;
using System.Drawing;
using TorvoZo.Resources.CashDeskServices;
using System.IO;
using System.IO.Compression;
using System.Collections.Generic;
using TorvoZo.Windows.Forms;
using Torvozo.PresentationLayer;
using EMailView = Torvozo.Services.EMailView;

namespace Torvozo.CashDeskApplication
{   
    public class TraceWindowManager: CashDeskPresentationLayer.TraceWindowManager
    {
        /// <summary>
        /// Passed to FindMessage with a LocalizationEnum value as the message number, so the enum
        /// entries must keep their order.
        /// </summary>
        private const int _cLocalizationDomain = 54;
       

        private enum LocalizationEnum
        {
            TitleText,
            DefinitionText,
            TraceFileSentOKTitle,
            TraceFileSentOKMessage,
            EMailSubject,
            FeedbackConfigurationIsWrong
        }

        /// <summary>
        /// Login used for every trace service call: reading the path, clearing, building the mail
        /// body and reading the trace bytes.
        /// </summary>
        private CashDeskServices.LoginView _login;

        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return Torvozo.Internationalization.LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName,
                _cLocalizationDomain, (int)localizationNumber);
        }

        private Icon _defaultIcon = ResourceAccessor.MyInstance.GetIcon("TorvoZo.Resources.CashDeskServices.Objects.Trace", 32, 32);
        private Image _defaultImage = ResourceAccessor.MyInstance.GetBitmap("TorvoZo.Resources.CashDeskServices.Objects.Trace", 32, 32);
        private string _filePath = string.Empty;
        /// <summary>
        /// Starts true, so the first FilePath read always asks the service. ClearTraceData sets it
        /// again.
        /// </summary>
        private bool _updateNeeded = true;

        public TraceWindowManager(CashDeskServices.LoginView login): base()
        {
            this.ValidationLayout = SecondaryWindowForm.ValidationLayoutEnum.LaunchByValidationKey;
            _login = login;

            ValidationView useTouchScreenOK = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
            this.UseTouchScreenExtension = ((useTouchScreenOK == null) || (useTouchScreenOK.Value));

            this.TitleIcon = _defaultIcon;
            this.TitleText = FindMessage(LocalizationEnum.TitleText);
            this.ControlHeader = string.Empty;
            this.DefinitionText = FindMessage(LocalizationEnum.DefinitionText);
            this.DefinitionImage = _defaultImage;
        }

        public override string FilePath
        {
            get
            {
                // The path is fetched again when nothing is cached or after a clear. Otherwise the
                // cached string is returned without a service call.
                if (string.IsNullOrEmpty(_filePath) || (_updateNeeded))
                {
                    _filePath = TraceServiceManager.MyInstance.GetTraceFilePathInHtml(_login);
                    _updateNeeded = false;
                }
                return _filePath;
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (_defaultIcon != null)
                {
                    _defaultIcon.Dispose();
                }
                if (_defaultImage != null)
                {
                    _defaultImage.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        public override void ClearTraceData()
        {
            TraceServiceManager.MyInstance.ClearTraceData(_login);
            // Forces the next FilePath read to ask the service for the path again, since the trace
            // content has just been cleared.
            _updateNeeded = true;
        }

        public override void SendTraceByMail()
        {
            EMailConfigurationView configuration = EMailServiceManager.MyInstance.GetEMailConfiguration();
            ValidationView configurationValidation = Torvozo.Application.HelperClass.ValidateEMailConfiguration(configuration);

            // A null validation result counts as acceptable. Only an explicit false stops here,
            // after the validation message is shown.
            if (configurationValidation != null && !configurationValidation.Value)
            {
                Torvozo.Application.HelperClass.ShowValidationViewMessage(this, configurationValidation);
                return;
            }

            // Even a configuration that passes validation is refused without a feedback address,
            // because that address is the only recipient.
            if ((configuration == null) || string.IsNullOrEmpty(configuration.FeedbackEMailAddress))
            {
                Torvozo.Application.HelperClass.ShowWarningMessageBox(this, FindMessage(LocalizationEnum.FeedbackConfigurationIsWrong));
                return;
            }

            if (configuration != null)
            {
                // Declared outside the try so the finally block can delete whatever attachments
                // were recorded, including when sending throws.
                string[] traceCompressedFilePaths = null;
                try
                {
                    EMailView mail = new EMailView();
                    mail.DisplayNameFrom = ApplicationServiceManager.MyInstance.GetApplicationName();
                    mail.AddressTo = configuration.FeedbackEMailAddress;
                    mail.Body = TraceServiceManager.MyInstance.GetEMailBody(_login);
                    mail.Subject = FindMessage(LocalizationEnum.EMailSubject);
                    mail.IsBodyHtml = false;
                    
                    // gzip des fichiers de trace car sinon le serveur Exchange bloque, qu'il soit en SMTP ou en https
                    mail.Attachments = GetCompressedFilePaths();
                    // Recorded before SendEMail, so a failed send still leads to cleanup. When no
                    // trace exists, Attachments is null and nothing gets deleted.
                    traceCompressedFilePaths = mail.Attachments;

                    EMailServiceManager.MyInstance.SendEMail(configuration, mail);
                    
                    // The success box is built only after SendEMail returns without throwing.
                    StandardMessageBoxEventArgs eventArgs = Torvozo.Application.HelperClass.GetStandardMessageBoxEventArgs(FindMessage(LocalizationEnum.TraceFileSentOKMessage), string.Empty);
                    eventArgs.Parameters.StandardMessageBoxIcon = TorvoZo.Windows.Forms.StandardMessageBoxIcon.Information;
                    eventArgs.Parameters.StandardMessageBoxButtons = TorvoZo.Windows.Forms.StandardMessageBoxButtons.OKCancel;
                    eventArgs.Parameters.Caption = FindMessage(LocalizationEnum.TraceFileSentOKTitle);
                    PresentationLayerHelper.ShowStandardMessageBox(this, eventArgs);
                }
                catch (Exception ex)
                {
                    // Any exception from building, compressing or sending is logged, and its
                    // message is shown in an error box with the same caption as the success box.
                    // It is not rethrown.
                    PresentationLayerHelper.WriteException(ex);
                    
                    StandardMessageBoxEventArgs eventArgs = Torvozo.Application.HelperClass.GetStandardMessageBoxEventArgs(ex.Message, string.Empty);
                    eventArgs.Parameters.StandardMessageBoxIcon = TorvoZo.Windows.Forms.StandardMessageBoxIcon.Error;
                    eventArgs.Parameters.StandardMessageBoxButtons = TorvoZo.Windows.Forms.StandardMessageBoxButtons.OKCancel;
                    eventArgs.Parameters.Caption = FindMessage(LocalizationEnum.TraceFileSentOKTitle);
                    PresentationLayerHelper.ShowStandardMessageBox(this, eventArgs);
                }
                finally
                {
                    // Suppression des fichiers compressées
                    if (traceCompressedFilePaths != null 
                        && traceCompressedFilePaths.Length > 0)
                    {
                        foreach (var tmpFile in traceCompressedFilePaths)
                        {
                            // Each temp file is made writable before deletion. A failure on one
                            // file is swallowed so the remaining files are still tried.
                            if (File.Exists(tmpFile))
                            {
                                try
                                {
                                    File.SetAttributes(tmpFile, FileAttributes.Normal);
                                    File.Delete(tmpFile);
                                }
                                catch { /* NA */ }
                            }
                        }
                    }
                }
            }
            // Reached after both a success and a handled failure, but not after the two early
            // returns above.
            base.SendTraceByMail();
        }


        /// <summary>
        /// Retourne la liste de chemin de fichiers de trace, compressés uxn à un
        /// </summary>
        private string[] GetCompressedFilePaths()
        {
            // Reads the raw trace and, when the service gives the path of an existing HTML trace
            // file, that file's bytes. Null is returned only when both are missing.
            byte[] traceFile = TraceServiceManager.MyInstance.GetTraceFileInBytes(_login);
            byte[] traceFileInHtml = null;
            string traceFilePathInHtml = TraceServiceManager.MyInstance.GetTraceFilePathInHtml(_login);
            if (!String.IsNullOrEmpty(traceFilePathInHtml) && File.Exists(traceFilePathInHtml))
            {
                traceFileInHtml = File.ReadAllBytes(traceFilePathInHtml);
            }

            if ((traceFile == null) && (traceFileInHtml == null))
            {
                return null;
            }

            // Holds at most two paths: the log first, then the HTML.
            List<string> pathsList = new List<string>(2);
            if (traceFile != null)
            {
                // Names are fixed inside the temp folder. ChangeExtension turns TraceFile into
                // TraceFile.log.gz, and FileMode.Create overwrites any file with that name left
                // from an earlier send.
                string attachmentFileName = Path.Combine(Path.GetTempPath(), "TraceFile");
                attachmentFileName = Path.ChangeExtension(attachmentFileName, ".log.gz");
                pathsList.Add(attachmentFileName);
                using (FileStream fileStream = new FileStream(attachmentFileName, FileMode.Create))
                {
                    using (GZipStream zippedStream = new GZipStream(fileStream, CompressionMode.Compress))
                    {
                        zippedStream.Write(traceFile, 0, traceFile.Length);
                        // Closing the gzip stream writes its footer and, by default, also closes
                        // the underlying file stream before the using blocks dispose both.
                        zippedStream.Close();
                    }
                }
            }
            if (traceFileInHtml != null)
            {
                // Same scheme for the HTML trace, giving TraceFileInHtml.html.gz in the temp
                // folder.
                string attachmentFileName = Path.Combine(Path.GetTempPath(), "TraceFileInHtml");
                attachmentFileName = Path.ChangeExtension(attachmentFileName, ".html.gz");
                pathsList.Add(attachmentFileName);
                using (FileStream fileStream = new FileStream(attachmentFileName, FileMode.Create))
                {
                    using (GZipStream zippedStream = new GZipStream(fileStream, CompressionMode.Compress))
                    {
                        zippedStream.Write(traceFileInHtml, 0, traceFileInHtml.Length);
                        zippedStream.Close();
                    }
                }
            }
            return pathsList.ToArray();
        }
    }
}
