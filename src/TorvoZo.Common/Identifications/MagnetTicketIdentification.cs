namespace TorvoZo.Common.Identifications
{
    using System;

    /// <summary>
    /// Magnetkarten Identifikation.
    /// </summary>
    [Serializable()]
    public class MagnetTicketIdentification
      : Identification
    {   // Felder.

        /// <summary>
        /// Kartennummer.
        /// </summary>
        private string _ticketId = "0000000";

        /// <summary>
        /// Spurtyp.
        /// </summary>
        private MagnetRecordingType _symbology;

        #region Konstruktoren

        /// <summary>
        /// Initialisiert eine neue Instanz der MagnetTicketIdentification-Klasse.
        /// </summary>
        public MagnetTicketIdentification()
        {   // Konstruktor.
        }
        public MagnetTicketIdentification( string identification )
        {   // Konstruktor.
            // The value is taken as given with no check. Null or empty replaces the default
            // "0000000", and Symbology stays at the enum's default value.
            _ticketId = identification;
        }
        public MagnetTicketIdentification( string identification, MagnetRecordingType symbology )
        {   // Konstruktor.
            _ticketId = identification;
            _symbology = symbology;
        }
        public MagnetTicketIdentification( MagnetTicketIdentification obj )
        {   // Konstruktor.
            if( obj == null )
                throw new ArgumentNullException( "obj" );
            // Both fields are copied. Strings are immutable, so the copy shares no mutable state
            // with the source.
            _ticketId = obj._ticketId;
            _symbology = obj._symbology;
        }

        #endregion Konstruktoren

        #region Eigenschaften

        /// <summary>
        /// Kartennummer.
        /// </summary>
        public string TicketId
        {
            get
            {
                return _ticketId;
            }
            set
            {
                _ticketId = value;
            }
        }

        /// <summary>
        /// Typ des Aufzeichnungsverfahrens.
        /// </summary>
        public MagnetRecordingType Symbology
        {
            get
            {
                return _symbology;
            }
            set
            {
                _symbology = value;
            }
        }

        #endregion Eigenschaften

        #region Methoden

        public override IdentificationSearchCriteria CreateIdentificationSearchCriteria()
        {   // Erstellt anhand der aktuell gesetzenen Identifikationsdaten 
            // ein Suchkriterienobjekt, welches bei Cache und Datei-Suche
            // verwendet werden kann. Das Suchkriterienobjekt speichert die
            // Suchdaten und erkennt dann ob ein dazu passendes gefunden wird.
            MagnetIdentificationSearchCriteria result = new MagnetIdentificationSearchCriteria();
            result.Identificator = _ticketId;
            // Symbology is only passed on when it is known. For Unknown, the criteria keep
            // whatever symbology they already hold, so the search relies on the identificator
            // alone.
            if( _symbology != MagnetRecordingType.Unknown )
                result.Symbology = _symbology;
            return result;
        }

        /// <summary>
        /// Erstellt eine Kopie der aktuellen MagnetCardIdentification-Instanz.
        /// </summary>
        /// <returns>Die kopierte MagnetCardIdentification-Instanz.</returns>
        public override object Clone()
        {
            // The copy keeps both ticket number and symbology, even though equality looks only at
            // the number.
            return new MagnetTicketIdentification( this );
        }

        /// <summary>
        /// Vergleicht die aktuelle MagentCardIdentification-Instanz mit einem angegebenen Objekt.
        /// </summary>
        /// <param name="obj">Das zu vergleichende Objekt.</param>
        /// <returns>
        /// Ein Wert, der die Reihenfolge dieser Instanz und des angegebenen Objekts 
        /// in der Sortierreihenfolge wiederspiegelt. 1, wenn obj null ist.
        /// </returns>
        public override int CompareTo( object obj )
        {
            if( obj == null )
                return 1;
            // Any other type, including other Identification subclasses, is rejected with an
            // exception rather than ordered. Null sorts before this instance.
            MagnetTicketIdentification magtic = obj as MagnetTicketIdentification;
            if( magtic == null )
                throw new ArgumentException( "incompatible type", "obj" );
            return this.CompareTo( magtic );
        }

        /// <summary>
        /// Vergleicht die aktuelle MagnetCardIdentification-Instanz mit einer angegebenen MagnetCardIdentification-Instanz.
        /// </summary>
        /// <param name="value">Die zu vergleichende MagnetCardIdentification-Instanz.</param>
        /// <returns>
        /// Ein Wert, der die Reihenfolge dieser MagnetCardIdentification-Instanz und der angegebenen 
        /// MagnetCardIdentification-Instanz in der Sortierreihenfolge wiederspiegelt. 1, wenn value null ist.
        /// </returns>
        public int CompareTo( MagnetTicketIdentification value )
        {
            if( value == null )
                return 1;
            // Order depends only on the ticket number, compared ordinally and ignoring case.
            // Symbology plays no part. A null TicketId sorts before any string, and two null ids
            // compare as 0.
            return String.Compare( this.TicketId, value.TicketId, StringComparison.OrdinalIgnoreCase );
        }

        /// <summary>
        /// Gibt an, ob die aktuelle MagentCardIdentification-Instanz das angegebene Objekt ist.
        /// </summary>
        /// <param name="obj">Das zu vergleichende Objekt.</param>
        /// <returns>
        /// true, wenn obj eine MagentCardIdentification-Instanz ist und den gleichen Wert wie die 
        /// aktuelle MagentCardIdentification-Instanz hat, andernfalls false.
        /// </returns>
        public override bool Equals( object obj )
        {
            if( obj == null )
                return false;
            // Unlike CompareTo, a foreign type simply gives false here and never throws.
            MagnetTicketIdentification magtic = obj as MagnetTicketIdentification;
            if( magtic == null )
                return false;
            return this.Equals( magtic );
        }

        /// <summary>
        /// Gibt an, ob die aktuelle MagentCardIdentification-Instanz das angegebene Objekt ist.
        /// </summary>
        /// <param name="obj">Das zu vergleichende Objekt.</param>
        /// <returns>
        /// true, wenn obj eine MagentCardIdentification-Instanz ist und den gleichen Wert wie die 
        /// aktuelle MagentCardIdentification-Instanz hat, andernfalls false.
        /// </returns>
        public bool Equals( MagnetTicketIdentification obj )
        {
            if( obj == null )
                return false;
            // Equality follows the same rule as CompareTo. "ab12" with one symbology equals "AB12"
            // with another.
            if( String.Compare( this.TicketId, obj.TicketId, StringComparison.OrdinalIgnoreCase ) != 0 )
                return false;
            return true;
        }

        #region statische Operatoren

        /// <summary>
        /// Gibt an, ob zwei angegebene MagnetCardIdentification-Instanzen den gleichen Wert haben.
        /// </summary>
        /// <param name="objA">Die MagnetCardIdentification-Instanz, die links vom Gleichheitsoperator steht.</param>
        /// <param name="objB">Die MagnetCardIdentification-Instanz, die rechts vom Gleichheitsoperator steht.</param>
        /// <returns>
        /// true, wenn die beiden MagnetCardIdentification-Instanzen die gleiche Instanz sind oder 
        /// den gleichen Wert haben, andernfalls false.
        /// </returns>
        public static bool operator ==( MagnetTicketIdentification objA, MagnetTicketIdentification objB )
        {
            // Object.Equals first checks for the same reference and for null, then calls the
            // virtual Equals. Two nulls are therefore equal, one null is unequal, and == is never
            // re-entered here.
            return Object.Equals( objA, objB );
        }

        /// <summary>
        /// Gibt an, ob zwei angegebene MagentCardIdentification-Instanzen ungleiche Werte haben.
        /// </summary>
        /// <param name="objA">Die MagnetCardIdentification-Instanz, die links vom Ungleichheitsoperator steht.</param>
        /// <param name="objB">Die MagnetCardIdentification-Instanz, die rechts vom Ungleichheitsoperator steht.</param>
        /// <returns>
        /// true, wenn die beiden MagnetCardIdentification-Instanzen nicht die gleiche Instanz sind oder 
        /// ungleiche Werte haben, andernfalls false.
        /// </returns>
        public static bool operator !=( MagnetTicketIdentification objA, MagnetTicketIdentification objB )
        {
            return !Object.Equals( objA, objB );
        }

        #endregion statische Operatoren

        /// <summary>
        /// Gibt den Hashcode für die aktuelle MagentCardIdentification-Instanz zurück.
        /// </summary>
        /// <returns>Der Hashcode für die aktuelle MagentCardIdentification-Instanz.</returns>
        public override int GetHashCode()
        {
            return base.GetHashCode();
        }

        /// <summary>
        /// Konvertiert die aktuelle MagnetCardIdentification-Instanz in ihre Zeichenfolgendarstellung.
        /// </summary>
        /// <returns>Zeichenfolgendarstellung der MagnetCardIdentification.</returns>
        public override string ToString()
        {
            // Only the number is returned, with no prefix or symbology. A number that itself
            // begins with "0-" does not come back unchanged through FromString: "0-5" becomes "5".
            return _ticketId;
        }

        #region Konvertierung

        /// <summary>
        /// Konvertiert die Zeichenfolgendarstellung einer Identifikation in eine gleichwertige 
        /// MagnetCardIdentification-Instanz.
        /// </summary>
        /// <param name="data">Die zu konvertierende Zeichenfolge.</param>
        /// <returns>Umgewandelte MagnetCardIdentification-Instanz.</returns>
        /// <exception cref="ArgumentNullException">Parameter data ist null.</exception>
        public static MagnetTicketIdentification FromString( string data )
        {
            // An empty string also raises ArgumentNullException, not only null.
            if( String.IsNullOrEmpty( data ) )
                throw new ArgumentNullException( "data" );
            // A leading "0-" is stripped, so "0-1234567" gives TicketId "1234567". Input without
            // the prefix is kept whole. Symbology is always Unknown, so the result only carries
            // the number.
            if( data.StartsWith( "0-" ) )
                return new MagnetTicketIdentification( data.Substring( "0-".Length ), MagnetRecordingType.Unknown );
            return new MagnetTicketIdentification( data, MagnetRecordingType.Unknown );
        }

        #endregion Konvertierung

        #endregion Methoden
    } 
}
