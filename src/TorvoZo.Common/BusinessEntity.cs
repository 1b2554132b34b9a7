namespace TorvoZo.Common
{
    using System;
    using System.Collections;
    using System.ComponentModel;
    using System.Reflection;

    /// <summary>
    /// Basisr basiert auf dem MSDN whitepaper (http://msdn.microsoft.com/en-us/library/ms973849.aspx). 
    /// Dabei wurden folgende Punkte verbessert:
    ///   - Die Klasse ist Serializable. (http://support.microsoft.com/kb/325079/en-us)
    ///   - Das An- und Abmelden am Event ist thread-safe.
    ///   - Das Event wird nicht mehr direkt aufgerufen.
    /// </summary>
    [Serializable()]
    public class BusinessEntity : IEditableObject, INotifyPropertyChanged
    {
        /// <summary>
        /// Access to PropertyChanged event handlers.
        /// </summary>
        [field: NonSerialized]
        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Raises the PropertyChanged event with the given arguments.
        /// </summary>
        /// <param name="args">
        /// The event arguments naming the changed property.
        /// </param>
        /// <remarks>
        /// Verwendung von OnPropertyChanged durch abgeleitete Klasse hinzugefügt.
        /// <seealso cref="OnPropertyChanged(String)"/>
        /// </remarks>
        protected virtual void OnPropertyChanged(PropertyChangedEventArgs args)
        {
            if( PropertyChanged != null )
            {
                PropertyChanged( this, args );
            }
        }

        /// <summary>
        /// Raises the PropertyChanged event for the given property.
        /// </summary>
        /// <param name="propertyName">
        /// Die Eigenschaft, die sich geändert hat.
        /// </param>
        /// <remarks>
        /// Version von OnPropertyChanged, die <paramref name="propertyName"/> erwartet.
        /// <seealso cref="OnPropertyChanged(PropertyChangedEventArgs)"/>
        /// </remarks>
        protected virtual void OnPropertyChanged(String propertyName)
        {
            if( PropertyChanged != null )
            {
                PropertyChanged( this, new PropertyChangedEventArgs( propertyName ) );
            }
        }

        /// <summary>
        /// Edit state is not serialized, so a deserialized copy starts outside an edit with no
        /// snapshot.
        /// </summary>
        [NonSerialized]
        private bool _inEdit;

        [NonSerialized]
        private ArrayList _oldPropertyValues;

        /// <summary>
        /// Gets all public instance properties which can be read and written to.
        /// </summary>
        /// <returns>
        /// An array containing PropertyInfo objects..
        /// </returns>
        protected PropertyInfo[] GetRelevantProperties()
        {
            ArrayList result = new ArrayList();

            // GetType() returns the runtime type, so properties declared by derived classes are
            // included.
            PropertyInfo[] properties = GetType().GetProperties( BindingFlags.Instance | BindingFlags.Public );
            foreach( PropertyInfo p in properties )
            {
                // Indexers are left out because GetValue and SetValue are called without index
                // arguments. Read-only or write-only properties could not be both captured and
                // restored.
                if( p.CanRead && p.CanWrite && (p.GetIndexParameters().Length == 0) )
                {
                    result.Add( p );
                }
            }

            return (PropertyInfo[])result.ToArray( typeof( PropertyInfo ) );
        }

        #region IEditableObject Members

        /// <summary>
        /// Begins an edit on an object.
        /// </summary>
        public virtual void BeginEdit()
        {
            // Repeated BeginEdit calls keep the first snapshot, so values from before the
            // outermost edit are what CancelEdit restores.
            if( !_inEdit )
            {
                _inEdit = true;
                // The snapshot is stored by position only. CancelEdit maps values back by index,
                // so both calls must yield the same properties in the same order.
                _oldPropertyValues = new ArrayList();

                PropertyInfo[] properties = this.GetRelevantProperties();
                foreach( PropertyInfo p in properties )
                {
                    _oldPropertyValues.Add( p.GetValue( this, null ) );
                }
            }
        }

        /// <summary>
        /// Pushes changes since the last BeginEdit or IBindingList.AddNew call into the underlying 
        /// object
        /// </summary>
        public void EndEdit()
        {
            if( _inEdit )
            {
                _inEdit = false;
                // Dropping the snapshot commits the edit. A later CancelEdit finds _inEdit false
                // and does nothing.
                _oldPropertyValues = null;
            }
        }

        /// <summary>
        /// Discards changes since the last BeginEdit call.
        /// </summary>
        public virtual void CancelEdit()
        {
            if( _inEdit )
            {
                _inEdit = false;
                PropertyInfo[] properties = this.GetRelevantProperties();
                for( int index = 0; index < properties.Length; index++ )
                {
                    // Restoring goes through the property setters, so any logic in them, such as
                    // change notifications, runs once for each property.
                    properties[ index ].SetValue( this, _oldPropertyValues[ index ], null );
                }
            }
        }
        #endregion
    }
}
