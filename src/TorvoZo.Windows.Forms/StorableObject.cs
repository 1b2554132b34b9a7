/*
 * Gives IStorableObject a base that does nothing, with every member virtual, so subclasses
 * override only what they need.
 */
namespace TorvoZo.Windows.Forms
{
	using System;
	using System.Windows.Forms;

	public class StorableObject : IStorableObject
	{
        public virtual object UniqueId
        {
            get
            {
                return null;
            }
        }

		public virtual event System.EventHandler SaveRequired;

		public virtual void Save()
		{
		}

		public virtual void Retrieve()
		{
		}

		protected virtual void OnSaveRequired(System.EventArgs e)
		{
			// Checks for subscribers first, because invoking a null event would throw.
			if (this.SaveRequired != null)
			{
				this.SaveRequired(this, e);
			}
		}

        public virtual void Delete()
        {
        }

        public virtual object Clone()
        {
            return null;
        }
	}
}
