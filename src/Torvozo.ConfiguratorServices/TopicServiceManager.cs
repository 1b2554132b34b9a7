using System.Collections.Generic;
using System.Reflection;
using TorvoZo.Windows.Forms;
using Torvozo.Services;

namespace Torvozo.ConfiguratorServices
{
    /// <summary>
    /// Instanciate all registered or default services
    /// </summary>
    public sealed class TopicServiceManager : ITopicService
    {
        // static instance
        private static TopicServiceManager _myInstance;

        // registered services
        private List<ITopicService> _registeredServices;

        /// <summary>
        /// Constructor hidden cause the class is "static equivalent" in an OOP Context
        /// </summary>
        private TopicServiceManager()
        {
        }

        /// <summary>
        /// Return instance
        /// </summary>
        public static TopicServiceManager MyInstance
        {
            get
            {
                // Lazy singleton, not thread safe.
                if (_myInstance == null)
                {
                    _myInstance = new TopicServiceManager();
                }
                return _myInstance;
            }
        }

        /// <summary>
        /// Registered services collection
        /// </summary>
        public List<ITopicService> RegisteredServices
        {
            get
            {
                // Created on first access, so callers never get a null list, only an empty one
                // before registration.
                if (_registeredServices == null)
                {
                    _registeredServices = new List<ITopicService>();
                }
                return _registeredServices;
            }
        }

        /// <summary>
        /// Get root topics
        /// </summary>
        /// <param name="login">User credential</param>
        /// <returns>TopicView</returns>
        public TopicView[] GetRootTopics(LoginView login)
        {
            // Unlike the pad managers, this passes its arguments directly rather than as an array
            // built beforehand. The order must still follow the parameters.
            return (TopicView[])ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), login);
        }

        /// <summary>
        /// Get sub topics from one topic
        /// </summary>
        /// <param name="login">User credential</param>
        /// <param name="topic">Id of the parent topic</param>
        /// <returns>TopicView</returns>
        public TopicView[] GetSubTopics(LoginView login, TopicView topic)
        {
            // Arguments are passed as login then topic, matching the parameter order.
            return (TopicView[])ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), login, topic);
        }

        /// <summary>
        /// Get topic details - short topic don't contain all data on porpoise
        /// </summary>
        /// <param name="topicId">Id of our topic</param>
        /// <returns>TopicView</returns>
        public TopicView GetTopic(string topicId)
        {
            // Takes no login, unlike the other topic calls.
            return (TopicView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), topicId);
        }

        /// <summary>
        /// Get pad corresponding to a topic
        /// </summary>
        /// <param name="topic">Id of our topic</param>
        /// <returns>ObjectPadBase</returns>
        public ObjectPadManager GetObjectPad(LoginView login, TopicView topic)
        {
            // The cast needs the registered service to return an ObjectPadManager or null.
            return (ObjectPadManager)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), login, topic);
        }

        /// <summary>
        /// Get task pad corresponding to a topic
        /// </summary>
        /// <param name="topic">Id of our topic</param>
        /// <returns>ObjectPadBase</returns>
        public TaskPadView GetTaskPad(LoginView login, TopicView topic)
        {
            return (TaskPadView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), login, topic);
        }

        /// <summary>
        /// Get property sheet corresponding to a topic
        /// </summary>
        /// <param name="topic">Id of our topic</param>
        /// <returns>ObjectPadBase</returns>
        public PropertySheetView GetPropertySheet(LoginView login, TopicView topic)
        {
            // A null result passes through the cast.
            return (PropertySheetView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), login, topic);
        }
    }
}
