using System.Collections.Generic;
using System.Reflection;
using Torvozo.Helpers;

namespace Torvozo.Services
{
    /// <summary>
    /// Whether the windows may be used on a touch screen.
    /// </summary>
    public interface ITouchScreenService
    {
        ValidationView GetTouchScreenRight();
    }

    /// <summary>
    /// Default touch screen service: the question is traced as not implemented and answered with
    /// null; a provider overrides it.
    /// </summary>
    public class TouchScreenService : ITouchScreenService
    {
        public virtual ValidationView GetTouchScreenRight()
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
            }
            return null;
        }
    }

    /// <summary>
    /// Forwards the touch screen question to the registered services: the right is what all of
    /// them grant.
    /// </summary>
    public sealed class TouchScreenServiceManager : ITouchScreenService
    {
        private static TouchScreenServiceManager _myInstance;

        private TouchScreenServiceManager()
        {
        }

        public static TouchScreenServiceManager MyInstance
        {
            get
            {
                if (_myInstance == null)
                {
                    _myInstance = new TouchScreenServiceManager();
                }
                return _myInstance;
            }
        }

        private List<ITouchScreenService> _registeredServices;

        public List<ITouchScreenService> RegisteredServices
        {
            get
            {
                if (_registeredServices == null)
                {
                    _registeredServices = new List<ITouchScreenService>();
                }
                return _registeredServices;
            }
        }

        public ValidationView GetTouchScreenRight()
        {
            return (ValidationView)ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodBase.GetCurrentMethod());
        }
    }
}
