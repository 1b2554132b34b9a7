using Torvozo.Services;


namespace Torvozo.ConfiguratorServices
{
    /// <summary>
    /// Instanciate all registered or default services
    /// </summary>
    public sealed class DataPresentationServiceManager : ObjectPadServiceManager, IDataPresentationService
    {
        // static instance
        private static DataPresentationServiceManager _myInstance;

        /// <summary>
        /// Constructor hidden cause the class is "static equivalent" in an OOP Context
        /// </summary>
        private DataPresentationServiceManager()
        {
        }

        /// <summary>
        /// Return instance
        /// </summary>
        public static DataPresentationServiceManager MyInstance
        {
            get
            {
                // Created on first use and kept for the life of the process; not thread safe.
                if (_myInstance == null)
                {
                    _myInstance = new DataPresentationServiceManager();
                }
                // Adds no methods of its own; every call goes to the base manager.
                return _myInstance;
            }
        }
    }
}
