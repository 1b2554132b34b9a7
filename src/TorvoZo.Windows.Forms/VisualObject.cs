using System.Drawing;

namespace TorvoZo.Windows.Forms
{
	/// <summary>
	/// Texts and pictures that name a type of object to the user.
	/// </summary>
	public interface IVisualObject
	{
		string TypeSingularText { get; }
		string TypePluralText { get; }
		Icon TypeIcon { get; }
		Image TypeImage { get; }
		string TypeGlossaryDefiniton { get; }
	}

	/// <summary>
	/// Base of the visual objects: no texts and no pictures until a subclass gives them.
	/// </summary>
	public abstract class VisualObject : IVisualObject
	{
		public virtual string TypeSingularText
		{
			get { return string.Empty; }
		}

		public virtual string TypePluralText
		{
			get { return string.Empty; }
		}

		public virtual Icon TypeIcon
		{
			get { return null; }
		}

		public virtual Image TypeImage
		{
			get { return null; }
		}

		public virtual string TypeGlossaryDefiniton
		{
			get { return string.Empty; }
		}
	}
}
