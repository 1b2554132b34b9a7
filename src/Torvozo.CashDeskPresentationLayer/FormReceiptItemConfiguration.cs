/*
 * Edits a receipt item configuration through a working copy, so the caller's object stays
 * untouched until the user confirms. The constructor copies the passed configuration into the copy
 * and loads every control from it. Each control's change handler writes its value into the copy,
 * and closing with DialogResult OK copies all seven fields back onto the caller's object. Dispose
 * unregisters the six input controls from the touch screen extension.
 */
namespace Torvozo.CashDeskPresentationLayer {
    using System;
    using System.Collections.Generic;
    using System.Windows.Forms;
    using Torvozo.Internationalization;
    using TorvoZo.Windows.Forms;
    using TorvoZo.Windows.Forms.TouchControls;
    
    
    internal partial class FormReceiptItemConfiguration : SecondaryWindowForm{
        
        /// <summary>
        /// Domain number passed with every label lookup, so all of this form's texts come from one
        /// domain of the localization file.
        /// </summary>
        private const int _cLocalizationDomain = 34;
        
        /// <summary>
        /// Working copy that the change handlers write into; a cancelled dialog simply discards it.
        /// </summary>
        private ReceiptItemConfiguration _localConfig;
        
        /// <summary>
        /// The caller's object, written only in OnClosed and only when the dialog ends with OK.
        /// </summary>
        private ReceiptItemConfiguration _configToUpdate;

        /// <summary>
        /// The enum value cast to int is the message number within the domain; for example,
        /// LocalizationEnum.Printer looks up message 1.
        /// </summary>
        private static string FindMessage(LocalizationEnum localizationNumber){
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, ((int)(localizationNumber)));
        }
        
        /// <summary>
        /// The base close runs first; afterwards each field the form edits is copied from the
        /// working copy to the caller's object.
        /// </summary>
        protected override void OnClosed(EventArgs e) {
            base.OnClosed(e);
            // para saber se o utilizador fez uma escolha, verificamos o dialog result
            if ((this.DialogResult == DialogResult.OK)) {
                this._configToUpdate.Context = this._localConfig.Context;
                this._configToUpdate.Template = this._localConfig.Template;
                this._configToUpdate.Printer = this._localConfig.Printer;
                this._configToUpdate.NumberOfCopies = this._localConfig.NumberOfCopies;
                this._configToUpdate.ShowPreview = this._localConfig.ShowPreview;
                this._configToUpdate.AddresseeCaptureMode = this._localConfig.AddresseeCaptureMode;
                this._configToUpdate.CommentCaptureMode = this._localConfig.CommentCaptureMode;
            }
        }
        
        /// <summary>
        /// Closing runs OnClosed, which uses DialogResult to decide whether the edits are applied.
        /// </summary>
        private void Manager_CloseWindowRequired(object sender, EventArgs e) {
            // para obtermos o resultado do utilizador, basta fechar
            this.Close();
        }
        
        /// <summary>
        /// A null selection is ignored, so the copy keeps its last value; the other selector
        /// handlers follow the same rule.
        /// </summary>
        private void oneToOneContext_SelectedObjectChanged(object sender, EventArgs e) {
            if ((this.oneToOneContext.SelectedObject != null)) {
                this._localConfig.Context = ((OneToOneRelationStruct)(this.oneToOneContext.SelectedObject));
            }
        }
        
        private void oneToOneTemplate_SelectedObjectChanged(object sender, EventArgs e) {
            if ((this.oneToOneTemplate.SelectedObject != null)) {
                this._localConfig.Template = ((OneToOneRelationStruct)(this.oneToOneTemplate.SelectedObject));
            }
        }
        
        private void oneToOnePrinter_SelectedObjectChanged(object sender, EventArgs e) {
            if ((this.oneToOnePrinter.SelectedObject != null)) {
                this._localConfig.Printer = ((OneToOneRelationStruct)(this.oneToOnePrinter.SelectedObject));
            }
        }
        
        private void oneToOneAddresseeCaptureMode_SelectedObjectChanged(object sender, EventArgs e) {
            if ((this.oneToOneAddresseeCaptureMode.SelectedObject != null)) {
                this._localConfig.AddresseeCaptureMode = ((OneToOneRelationStruct)(this.oneToOneAddresseeCaptureMode.SelectedObject));
            }
        }
        
        private void oneToOneCommentCaptureMode_SelectedObjectChanged(object sender, EventArgs e) {
            if ((this.oneToOneCommentCaptureMode.SelectedObject != null)) {
                this._localConfig.CommentCaptureMode = ((OneToOneRelationStruct)(this.oneToOneCommentCaptureMode.SelectedObject));
            }
        }
        
        /// <summary>
        /// The box's value is cast to int; the designer limits entry to two characters.
        /// </summary>
        private void numBoxNumberOfCopies_ValueChanged(object sender, EventArgs e) {
            this._localConfig.NumberOfCopies = ((int)(this.numBoxNumberOfCopies.Value));
        }
        
        private void chkShowPreview_CheckedChanged(object sender, EventArgs e) {
            this._localConfig.ShowPreview = this.chkShowPreview.Checked;
        }
        
        /// <summary>
        /// Removes the same six controls the constructor registers, and does so even when none were
        /// registered. Manager is cleared only after the base dispose has run.
        /// </summary>
        protected override void Dispose(bool disposing) {
            if (disposing) {
                TouchScreenExtension.Remove(this.oneToOneContext);
                TouchScreenExtension.Remove(this.oneToOneTemplate);
                TouchScreenExtension.Remove(this.oneToOnePrinter);
                TouchScreenExtension.Remove(this.numBoxNumberOfCopies);
                TouchScreenExtension.Remove(this.oneToOneAddresseeCaptureMode);
                TouchScreenExtension.Remove(this.oneToOneCommentCaptureMode);
                if ((this.components != null)) {
                    this.components.Dispose();
                }
            }
            base.Dispose(disposing);
            this.Manager = null;
        }
        
        /// <summary>
        /// These values are message numbers in the domain, so renumbering one makes its label show
        /// a different text.
        /// </summary>
        private enum LocalizationEnum {
            
            Template = 0,
            
            Printer = 1,
            
            NumberOfCopies = 2,
            
            Context = 3,
            
            AddresseeCaptureMode = 4,
            
            CommentCaptureMode = 5,
            
            ShowPreview = 6,
        }
    }
}
