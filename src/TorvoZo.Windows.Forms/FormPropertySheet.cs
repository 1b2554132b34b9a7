namespace TorvoZo.Windows.Forms
{
	using System;
	using CrystalDecisions.CrystalReports.Engine;

	/// <summary>
	/// Kept so existing callers still compile: every constructor forwards its arguments unchanged
	/// to PropertySheetForm and adds nothing. The Obsolete attribute has no error flag, so using
	/// this class gives a compiler warning, not an error. Behaviour changes belong in
	/// PropertySheetForm.
	/// </summary>
	[Obsolete("From V02.02.00: Use PropertySheet Form instead")]
	public class FormPropertySheet : PropertySheetForm
	{
	    /// <summary>Parameterless constructor that enables the use of the form by the designer. Not for use in the application.</summary>
        public FormPropertySheet()
            : base()
        {
        }

        /// <summary>Initializes a new instance of the <see cref="FormPropertySheet"/> class using the specificied <paramref name="pObject"/>.</summary>
        /// <param name="pObject">The object to be represented in the <see cref="FormPropertySheet"/>'s <see cref="PropertySheetForm.PropertySheetControl"/> sheet.</param>
        public FormPropertySheet(IStorableObject pObject)
            : base(pObject)
        {
        }

        /// <summary>Initializes a new instance of the <see cref="FormPropertySheet"/> using the specified <paramref name="pObjects"/>.</summary>
        /// <param name="pObjects">The objects to be represented in the <see cref="FormPropertySheet"/>'s <see cref="PropertySheetForm.PropertySheetControl"/> sheet.</param>
        public FormPropertySheet(IStorableObject[] pObjects)
            : base(pObjects)
        {
        }

        /// <summary>Initializes a new instance of the <see cref="FormPropertySheet"/> class using the specified parameters</summary>
        /// <param name="pObjects">The object to be represented in the <see cref="FormPropertySheet"/>'s <see cref="PropertySheetForm.PropertySheetControl"/> sheet.</param>
        /// <param name="pReport">The Report associated to the objects.</param>
        public FormPropertySheet(IStorableObject[] pObjects, ReportDocument pReport)
            : base(pObjects, pReport)
        {
        }
	}
}
