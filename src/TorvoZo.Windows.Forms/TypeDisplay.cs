/*
 * Bundles how a type is shown to users (its texts, icon, image and glossary text) in a disposable
 * struct. When no image is given, the main constructor draws the icon into a 32x32 bitmap and then
 * owns that bitmap, which Dispose releases. Images passed in by the caller are never disposed
 * here. A wrapper class exposes a TypeDisplay through the older VisualObject properties.
 */
namespace TorvoZo.Windows.Forms
{
    using System;
    using System.Drawing;
    using System.Windows.Forms;

    public struct TypeDisplay : IDisposable
    {
        /// <summary>
        /// This flag is true only when the constructor created _image itself, and Dispose checks it
        /// before releasing the image.
        /// </summary>
        private Boolean _disposeImage;
        private Type _type;
        private String _singularText;
        private String _pluralText;
        private Icon _icon;
        private Image _image;
        private String _glossaryDefinition;

        /// <summary>
        /// The singular text also serves as the glossary definition.
        /// </summary>
        public TypeDisplay(Type pType, String pSingularText, Icon pIcon)
            : this(pType, pSingularText, pIcon, pSingularText)
        { }

        /// <summary>
        /// Builds the plural by appending "s", so "Invoice" becomes "Invoices", while a null or
        /// empty singular gives an empty plural. The image is passed as null, so any icon gets
        /// drawn into a bitmap.
        /// </summary>
        public TypeDisplay(Type pType, String pSingularText, Icon pIcon, String pGlossaryDefinition)
            : this(pType, pSingularText, !String.IsNullOrEmpty(pSingularText) ? String.Format("{0}s", pSingularText) : String.Empty, pIcon, null, pGlossaryDefinition)
        { }

        public TypeDisplay(Type pType, String pSingularText, String pPluralText, Icon pIcon, Image pImage, String pGlossaryDefinition)
        {
            _disposeImage = false;
           
            _type               = pType;
            _singularText       = pSingularText;
            _pluralText         = pPluralText;
            _icon               = pIcon;
            _image              = pImage;
            //if we have an icon with low colors displaying it will fail, the solution is to use an image that has it's own memory
            if (_image == null && _icon != null)
            {
                // DrawIcon draws the icon at its own size from the top-left corner, so any part
                // beyond 32x32 pixels falls outside the bitmap.
                _image = new Bitmap(32, 32);
                using (Graphics g = Graphics.FromImage(_image))
                {
                    g.DrawIcon(_icon, 0, 0);
                }
                _disposeImage = true;
            }
            _glossaryDefinition = pGlossaryDefinition;
        }

        [Obsolete("From V02.02.00: Use TypeDisplay(Type, string, string, System.Drawing.Icon, System.Drawing.Image, string) instead.", false)]
        public TypeDisplay(Type pType, IVisualObject pVisualObject)
        {
            _disposeImage = false;

            _type               = pType;
            _singularText       = pVisualObject != null ? pVisualObject.TypeSingularText : String.Empty;
            _pluralText         = pVisualObject != null ? pVisualObject.TypePluralText : String.Empty;
            _icon               = pVisualObject != null ? pVisualObject.TypeIcon : null;
            _image              = pVisualObject != null ? pVisualObject.TypeImage : null;
            _glossaryDefinition = pVisualObject != null ? pVisualObject.TypeGlossaryDefiniton : String.Empty;
        }

        public Type Type
        {
            get { return _type; }
        }

        public String SingularText
        {
            get { return _singularText; }
        }

        public String PluralText
        {
            get { return _pluralText; }
        }

        public Icon Icon
        {
            get { return _icon; }
        }

        public Image Image
        {
            get { return _image; }
        }

        public String GlossaryDefinition
        {
            get { return _glossaryDefinition; }
        }

        [Obsolete("From V02.02.00: Do not use anymore.",false)]
        public IVisualObject ViusalObject
        {
            // Each read creates a new wrapper that holds its own copy of this struct.
            get { return new VisualObjectForPropertySheetControl(this); }
        }

        /// <summary>
        /// Only the bitmap created in the constructor is disposed; the icon and any image passed in
        /// stay the caller's to release.
        /// </summary>
        public void Dispose()
        {
            if (this._disposeImage && _image != null)
            {
                _image.Dispose();
            }
        }
    }

    [Obsolete("From V02.02.00: Not for use.",false)]
    public class VisualObjectForPropertySheetControl : VisualObject
    {
        /// <summary>
        /// TypeDisplay is a value type, so this field holds a copy made at construction.
        /// </summary>
        private TypeDisplay _typeDisplay;

        public VisualObjectForPropertySheetControl(TypeDisplay typeDisplay)
        {
            _typeDisplay = typeDisplay;
        }

        public override string TypeGlossaryDefiniton
        {
            get { return _typeDisplay.GlossaryDefinition; }
        }

        public override Icon TypeIcon
        {
            get { return _typeDisplay.Icon; }
        }

        public override Image TypeImage
        {
            get { return _typeDisplay.Image; }
        }

        public override string TypePluralText
        {
            get { return _typeDisplay.PluralText; }
        }

        public override string TypeSingularText
        {
            get { return _typeDisplay.SingularText; }
        }
    }
}
