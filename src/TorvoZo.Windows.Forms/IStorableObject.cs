namespace TorvoZo.Windows.Forms
{
	using System;
	using System.Windows.Forms;

	/// <summary>
	/// Clone is inherited from ICloneable. The StorableObject base class returns null from it.
	/// </summary>
	public interface IStorableObject : ICloneable
    {
        object UniqueId
        {
            get;
        }

        event EventHandler SaveRequired;

		void Save();
		void Retrieve();
        void Delete();
    }

    public enum SaveOption
    {
        WithQuestion, WithSave, WithoutSave,
        /// <summary>Saves without asking, as a part of the sheet does before it works on the saved object.</summary>
        Hierarchically
    }
}
