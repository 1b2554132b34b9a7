using System;
using System.Drawing;
using Torvozo.Services;

namespace Torvozo.ConfiguratorServices
{
    /// <summary>
    /// Object which contain data and help transfer
    /// </summary>
    [Serializable]
    public class TopicView : BaseView
    {
        /// <summary>
        /// Initialize value
        /// </summary>
        public TopicView()
            : this(string.Empty, string.Empty, TopicTypeEnum.ObjectPad)
        {
        }

        /// <summary>
        /// Initialize value with parameters
        /// </summary>
        /// <param name="id">Primary key</param>
        /// <param name="stringRepresentation">Remarkable data</param>
        /// <param name="type">Topic type</param>
        public TopicView(string id, string stringRepresentation, TopicTypeEnum type)
            : this(id, stringRepresentation, type, null)
        {
        }

        /// <summary>
		/// Initialize value with parameters
		/// </summary>
		/// <param name="id">Primary key</param>
		/// <param name="stringRepresentation">Remarkable data</param>
		/// <param name="type">Topic type</param>
		/// <param name="picture">Picture</param>
        public TopicView(string id, string stringRepresentation, TopicTypeEnum type, Image picture)
        {
            // The default constructor gives an empty id, unlike the other views which generate a
            // Guid, so default topics share the same id.
            Id = id;
            StringRepresentation = stringRepresentation;
            Type = type;
            // Picture may be null; the shorter constructors pass null.
            Picture = picture;
        }

        /// <summary>
        /// Topic type
        /// </summary>
        public TopicTypeEnum Type
        {
            get;
            set;
        }

        /// <summary>
        /// Picture
        /// </summary>
        public Image Picture
        {
            // Holds an Image reference; this class does not dispose it.
            get;
            set;
        }
    }
}
