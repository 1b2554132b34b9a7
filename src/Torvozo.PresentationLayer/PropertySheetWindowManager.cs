/*
 * Holds the objects a property sheet window edits and the property sheet control that displays
 * them. These sit on top of the secondary window manager's title, header and definition data.
 * FormPropertySheet reads both values when the manager is attached; the setters here store a value
 * without raising PropertyChanged. Each accessor throws ObjectDisposedException once Disposed is
 * true.
 */
using System;
using System.Drawing;

using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    public class PropertySheetWindowManager : SecondaryWindowManager, IPropertySheetWindowManager
    {
        // Private members

        private IStorableObject[] _selectedObjects;
        private TorvoZo.Windows.Forms.PropertySheetControl _propertySheetControl;

        // Constructor

        public PropertySheetWindowManager() : this(null, string.Empty, string.Empty, null, string.Empty) {}

        /// <summary>
        /// The parameterless constructor passes a null icon and image and empty texts. Every
        /// instance starts at the small secondary window size, already scaled by the resource
        /// scaling factor.
        /// </summary>
        public PropertySheetWindowManager(
            Icon titleIcon,
            string titleText,
            string controlHeader,
            System.Drawing.Image definitionImage,
            string definitionText) : base(titleIcon, titleText, controlHeader, definitionImage, definitionText)
        {
            this.Size = PresentationLayerHelper.cSecondaryWindowSmallSize;
        }

        #region Public Properties

        /// <summary>
        /// Stays null until a caller sets it, because no constructor assigns it.
        /// </summary>
        public virtual IStorableObject[] SelectedObjects
        {
            get
            {
                if (this.Disposed)
                {
                    throw new System.ObjectDisposedException(this.GetType().Name);
                }
                return this._selectedObjects;
            }
            set
            {
                if (this.Disposed)
                {
                    throw new System.ObjectDisposedException(this.GetType().Name);
                }
                this._selectedObjects = value;
            }
        }

        public virtual PropertySheetControl PropertySheetControl
        {
            get
            {
                if (this.Disposed)
                {
                    throw new System.ObjectDisposedException(this.GetType().Name);
                }
                return this._propertySheetControl;
            }
            set
            {
                if (this.Disposed)
                {
                    throw new System.ObjectDisposedException(this.GetType().Name);
                }
                this._propertySheetControl = value;
            }
        }
        #endregion
    }
}
