/*
 * Serializable description of one receipt: list-item choices for template, printer, addressee
 * capture mode, comment capture mode and context, plus a copy count and a preview flag.
 */
using System;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
    [Serializable]
    public class ReceiptView : BaseView
    {

        #region properties

        public ListItemView Template { get; set; }
        public ListItemView Printer { get; set; }
        public ListItemView AddresseeCaptureMode { get; set; }
        public ListItemView CommentCaptureMode { get; set; }
        public ListItemView Context { get; set; }
        /// <summary>
        /// Starts at zero because no constructor sets it, and nothing here requires at least one
        /// copy.
        /// </summary>
        public int NumberOfCopies { get; set; }
        public bool ShowPreview { get; set; }

        #endregion

        #region constructors
        public ReceiptView() : this(Guid.NewGuid().ToString(), String.Empty)
        {
        }

        public ReceiptView(string id, string stringRepresentation)
        {
            this.Id = id;
            this.StringRepresentation = stringRepresentation;
        }
        #endregion
    }
}
