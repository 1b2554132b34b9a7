/*
 * Serializable view of an on-line service entry, pairing the base view's identifier and display
 * text with an optional availability label and image.
 */
using System;
using System.Drawing;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
	[Serializable]
	public class OnLineServiceShortView : BaseView
	{
		/// <summary>
		/// Without arguments, each instance gets a fresh GUID string as its id, empty text and null
		/// availability values.
		/// </summary>
		public OnLineServiceShortView() : this(Guid.NewGuid().ToString(), String.Empty)
		{
		}

		public OnLineServiceShortView(string id, string stringRepresentation) : this(id, stringRepresentation, null, null)
		{
		}

		public OnLineServiceShortView(string id, string stringRepresentation, string availabilityString, Image availabilityImage)
		{
			Id = id;
			StringRepresentation = stringRepresentation;
			AvailabilityString = availabilityString;
			AvailabilityImage = availabilityImage;
		}

		public string AvailabilityString
		{
			get; set;
		}

		public Image AvailabilityImage
		{
			get; set;
		}
	}
}
