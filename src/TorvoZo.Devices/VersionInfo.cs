using System;
using System.Text;

namespace TorvoZo.Devices
{
	/// <summary>
	/// Represents informations about component version.
	/// </summary>
	public class VersionInfo
	{
		#region Constructor
		/// <summary>
		/// Disable default constructor.
		/// </summary>
		private VersionInfo()
		{
		}
		/// <summary>
		/// Constructor to create instance.
		/// </summary>
		/// <param name="deviceType">The TS200 device type.</param>
		/// <param name="componentCategory">The component category.</param>
		/// <param name="boardId">The board id.</param>
		/// <param name="firmwareCategory">The firmware category ei. 'Boot', 'Appl', 'Script'.</param>
		/// <param name="firmwareVersion">The firmware version.</param>
		public VersionInfo(string deviceType, string componentCategory, string boardId, string firmwareCategory, Version firmwareVersion)
		{
			// All five values must be non-null; empty strings pass.
			if (deviceType == null)
			{
				throw new ArgumentNullException("deviceType");
			}
			if (boardId == null)
			{
				throw new ArgumentNullException("boardId");
			}
			if (componentCategory == null)
			{
				throw new ArgumentNullException("componentCategory");
			}
			if (firmwareCategory == null)
			{
				throw new ArgumentNullException("firmwareCategory");
			}
			if (firmwareVersion == null)
			{
				throw new ArgumentNullException("firmwareVersion");
			}

			this.DeviceType = deviceType;
			this.ComponentCategory = componentCategory;
			this.BoardId = boardId;
			this.FirmwareCategory = firmwareCategory;
			this.FirmwareVersion = firmwareVersion;
			// Prefix and extension default to empty, so these properties are never null.
			this.FirmwareFilePrefix = String.Empty;
			this.FirmwareFileExtension = String.Empty;
		}
		/// <summary>
		/// Constructor to create instance.
		/// </summary>
		/// <param name="deviceType">The TS200 device type.</param>
		/// <param name="componentCategory">The component category.</param>
		/// <param name="boardId">The board id.</param>
		/// <param name="firmwareCategory">The firmware category ei. 'Boot', 'Appl', 'Script'.</param>
		/// <param name="firmwareVersion">The firmware version.</param>
		/// <param name="firmwareFilePrefix">the file prefix used only on prefixed files under Flash-Tool jurisdiction.</param>
		/// <param name="firmwareFileExtension">The file extension, ei. 'sb7', 'sdb'.</param>
		public VersionInfo(string deviceType, string componentCategory, string boardId, string firmwareCategory, Version firmwareVersion, string firmwareFilePrefix, string firmwareFileExtension)
		{
			if (deviceType == null)
			{
				throw new ArgumentNullException("deviceType");
			}
			if (boardId == null)
			{
				throw new ArgumentNullException("boardId");
			}
			if (componentCategory == null)
			{
				throw new ArgumentNullException("componentCategory");
			}
			if (firmwareCategory == null)
			{
				throw new ArgumentNullException("firmwareCategory");
			}
			if (firmwareVersion == null)
			{
				throw new ArgumentNullException("firmwareVersion");
			}
			// Prefix and extension may be empty but not null.
			if (firmwareFilePrefix == null)
			{
				throw new ArgumentNullException("firmwarePrefix");
			}
			if (firmwareFileExtension == null)
			{
				throw new ArgumentNullException("firmwareExtension");
			}

			this.DeviceType = deviceType;
			this.ComponentCategory = componentCategory;
			this.BoardId = boardId;
			this.FirmwareCategory = firmwareCategory;
			this.FirmwareVersion = firmwareVersion;
			this.FirmwareFilePrefix = firmwareFilePrefix;
			this.FirmwareFileExtension = firmwareFileExtension;
		}
		#endregion

		#region Public properties
		/// <summary>
		/// Gets the TS200 device type.
		/// </summary>
		public string DeviceType { get; private set; }

		/// <summary>
		/// Gets the component category.
		/// </summary>
		public string ComponentCategory { get; private set; }

		/// <summary>
		/// Gets the board id.
		/// </summary>
		public string BoardId { get; private set; }

		/// <summary>
		/// Gets the firmware category.
		/// </summary>
		public string FirmwareCategory { get; private set; }

		/// <summary>
		/// Gets the firmware version.
		/// </summary>
		public Version FirmwareVersion { get; private set; }

		/// <summary>
		/// Gets the firmware file prefix.
		/// </summary>
		/// <remarks>
		/// A file which shall be managed by <see cref="IFlash"/> interface for example will carry a prefix. 
		/// </remarks>
		public string FirmwareFilePrefix { get; private set; }

		/// <summary>
		/// Gets the firmware file extension.
		/// </summary>
		public string FirmwareFileExtension { get; private set; }
		#endregion

		#region Public methods
		/// <summary>
		/// A string representation of instance.
		/// </summary>
		/// <returns>A string.</returns>
		public override string ToString()
		{
			// Parts are joined with " - " in the order type, category, board, firmware category,
			// prefix, version, extension. The prefix comes before the version, not beside the
			// extension.
			StringBuilder sb = new StringBuilder();
			// The constructors never leave a field null, so every part appears. Example:
			// "MobileReader.Gate - RFID - B1 - Boot - KB - 1.2 - b70". An empty prefix leaves " -
			// - " before the version.
			if (this.DeviceType != null)
			{
				sb.Append(this.DeviceType);
				sb.Append(" - ");
			}
			if (this.ComponentCategory != null)
			{
				sb.Append(this.ComponentCategory);
				sb.Append(" - ");
			}
			if (this.BoardId != null)
			{
				sb.Append(this.BoardId);
				sb.Append(" - ");
			}
			if (this.FirmwareCategory != null)
			{
				sb.Append(this.FirmwareCategory);
				sb.Append(" - ");
			}
			if (this.FirmwareFilePrefix != null)
			{
				sb.Append(this.FirmwareFilePrefix);
				sb.Append(" - ");
			}
			if (this.FirmwareVersion != null)
			{
				sb.Append(this.FirmwareVersion.ToString());
				sb.Append(" - ");
			}
			if (this.FirmwareFileExtension != null)
			{
				sb.Append(this.FirmwareFileExtension);
			}
			return sb.ToString();
		}
		#endregion
	}
}
