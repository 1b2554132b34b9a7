/*
 * Describes a filter and is serializable, adding an optional Image to the Id and
 * StringRepresentation it sets; every constructor chains down to the three-argument one, with a
 * null image when none is given.
 */
using System;
using System.Drawing;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
	[Serializable()]
	public class FilterView : BaseView
	{
		public FilterView()
			: this(Guid.NewGuid().ToString(), string.Empty)
		{
		}

		public FilterView(string id, string stringRepresentation)
			: this(id, stringRepresentation, (Image)null)
		{
		}

		public FilterView(string id, string stringRepresentation, Image image)
		{
			Id = id;
			StringRepresentation = stringRepresentation;
			Image = image;
		}

		public Image Image { get; set; }
	}
}
