using System.Reflection;
using TorvoZo.Windows.Forms;
using Torvozo.Helpers;
using Torvozo.Services;
using Torvozo.ConfiguratorServices;

namespace Torvozo.ConfiguratorServices
{
    /// <summary>
    /// Default topic services
    /// </summary>
    public class TopicService : ITopicService
    {
        /// <summary>
        /// Get root topics
        /// </summary>
        /// <param name="login">User credential</param>
        /// <returns>TopicView</returns>
        public virtual TopicView[] GetRootTopics(LoginView login)
        {
            // The default returns null; callers must treat null as no topics.
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
            }
            return null;
        }

        /// <summary>
        /// Get sub topics from one topic
        /// </summary>
        /// <param name="login">User credential</param>
        /// <param name="topic">Id of the parent topic</param>
        /// <returns>TopicView</returns>
        public virtual TopicView[] GetSubTopics(LoginView login, TopicView topic)
        {
            // The parent topic is ignored by this stub.
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
            }
            return null;
        }

        /// <summary>
        /// Get topic details - short topic don't contain all data on porpoise
        /// </summary>
        /// <param name="topicId">Id of our topic</param>
        /// <returns>TopicView</returns>
        public virtual TopicView GetTopic(string topicId)
        {
            // The topic id is ignored, and null is returned.
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
            }
            return null;
        }

        /// <summary>
        /// Get pad corresponding to a topic
        /// </summary>
        /// <param name="topic">Id of our topic</param>
        /// <returns>ObjectPadBase</returns>
        public virtual ObjectPadManager GetObjectPad(LoginView login, TopicView topic)
        {
            // No pad manager is returned by default.
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
            }
            return null;
        }

        /// <summary>
        /// Get task pad corresponding to a topic
        /// </summary>
        /// <param name="topic">Id of our topic</param>
        /// <returns>ObjectPadBase</returns>
        public virtual TaskPadView GetTaskPad(LoginView login, TopicView topic)
        {
            // No task pad is returned by default.
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
            }
            return null;
        }

        /// <summary>
        /// Get property sheet corresponding to a topic
        /// </summary>
        /// <param name="topic">Id of our topic</param>
        /// <returns>ObjectPadBase</returns>
        public virtual PropertySheetView GetPropertySheet(LoginView login, TopicView topic)
        {
            // No property sheet is returned by default.
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
            }
            return null;
        }
    }
}
