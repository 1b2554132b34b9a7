/*
 * Holds the settings gathered for one ticket production: print, write and erase parameters given
 * at construction, a privately owned copy of the imprint bitmap, and a list of barcode blocks that
 * callers fill in.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using TorvoZo.DataCarriers;

namespace TorvoZo.Devices
{
    internal class OposProductionContext
    {
        private OposProductionContext() { }

        public OposProductionContext(ProductionParams prodParams, DataCarrierWriteParams writeParams, TicketPrintParams printParams, TicketEraseParams eraseParams)
        {
            // A null prodParams aborts construction with ArgumentNullException, while the print,
            // write and erase parameters may each be null.
            if (prodParams == null)
            {
                throw new ArgumentNullException("prodParams", "internal error - OposProductionContext no prodParams");
            }
            _printParams = printParams;
            _writeParams = writeParams;
            _eraseParams = eraseParams;
        }

        #region fields

        private Bitmap _imprint;
        private TicketPrintParams _printParams = null;
        private DataCarrierWriteParams _writeParams = null;
        private TicketEraseParams _eraseParams = null;
        private List<OposBarcodeBlock> _barcodeBlocks = new List<OposBarcodeBlock>();

        #endregion

        public Bitmap Imprint
        {
            get { return _imprint; }
            // The setter disposes the previous bitmap first and then stores a clone, so this
            // context owns its copy and the caller may dispose its own; assigning null just clears
            // the image.
            set
            {
                ClearImprint();
                if (value != null)
                {
                    _imprint = (Bitmap)value.Clone();
                }
            }
        }

        /// <summary>
        /// A second call does nothing because the field is set to null after disposal.
        /// </summary>
        public void ClearImprint()
        {
            if (_imprint != null)
            {
                _imprint.Dispose();
                _imprint = null;
            }
        }

        /// <summary>
        /// There is no setter, so callers add blocks to this same list instead of replacing it.
        /// </summary>
        public List<OposBarcodeBlock> BarcodeBlocks
        {
            get { return _barcodeBlocks; }
        }


        public TicketPrintParams PrintParams
        {
            get { return _printParams; }
            set { _printParams = value; }
        }

        public DataCarrierWriteParams WriteParams
        {
            get { return _writeParams; }
            set { _writeParams = value; }
        }
    }
}
