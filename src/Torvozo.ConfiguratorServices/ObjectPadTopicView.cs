using System;
using System.Drawing;

namespace Torvozo.ConfiguratorServices
{
    /// <summary>
    /// Object which contain data and help transfer
    /// </summary>
    [Serializable]
    public class ObjectPadTopicView : TopicView
    {
        /// <summary>
        /// Initialize value
        /// </summary>
        public ObjectPadTopicView(ObjectPadTypeEnum objectPadType) : 
			this(string.Empty, string.Empty, objectPadType)
        {
        }

        /// <summary>
		/// Initialize value with parameters
		/// </summary>
        /// <param name="id">Primary key</param>
        /// <param name="stringRepresentation">Remarkable data</param>
        /// <param name="objectPadType">Object pad type</param>
        public ObjectPadTopicView(string id, string stringRepresentation, ObjectPadTypeEnum objectPadType) : 
			this(id, stringRepresentation, objectPadType, null)
        {
        }

        /// <summary>
		/// Initialize value with parameters
		/// </summary>
		/// <param name="id">Primary key</param>
		/// <param name="stringRepresentation">Remarkable data</param>
		/// <param name="objectPadType">Object pad type</param>
		/// <param name="picture">Picture</param>
        public ObjectPadTopicView(string id, string stringRepresentation, ObjectPadTypeEnum objectPadType, Image picture) :
            base(id, stringRepresentation, TopicTypeEnum.ObjectPad, picture)
		{
			// Set after the base has fixed the topic type to ObjectPad, so every pad topic is an
			// ObjectPad topic.
			ObjectPadType = objectPadType;
		}

		/// <summary>
		/// Object pad type
		/// </summary>
		public ObjectPadTypeEnum ObjectPadType
		{
			// Settable, so it can later differ from the value given to the constructor.
			get;
			set;
		}
    }
}
