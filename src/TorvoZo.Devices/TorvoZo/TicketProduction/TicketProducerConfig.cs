using System;

using TorvoZo.Common;
using TorvoZo.Devices;

namespace TorvoZo.TicketProduction
{
   /// <summary>
   /// Holds all relevant data to configure a 'TicketProducer' instance.<br />
   /// Configures the imprint offset, the underlying device, the auto flag    
   /// and claiming timeouts.
   /// </summary>
   public class TicketProducerConfig
   {
      //---------------------------------------------------------
      // Member declarations
      //---------------------------------------------------------
      private bool _autoClaiming = false;

      /// <summary>
      /// Each constructor fills only one of these two, and the other stays null; the parameterless
      /// constructor leaves both null.
      /// </summary>
      private DeviceConfig _deviceConfig = null;
      private Device _device = null;
      private string _name = String.Empty;
      private string _description = String.Empty;

      private VectorF _position = new VectorF(0, 0);
      /// <summary>
      /// No setter exists, so this stays true for every instance.
      /// </summary>
      private bool _autoInitialize = true;
      /// <summary>
      /// Only the factory constructor rejects a negative value; the ClaimTimeout setter stores any
      /// value unchecked.
      /// </summary>
      private int _claimTimeout = 7000;
      private int _defaultFeedTimeout = 9500;


      #region ctor
      /// <summary>
      /// Standard ctor initializing things to useful defaluts.
      /// </summary>
      public TicketProducerConfig()
      { 
      }
      /// <summary>
      /// Ctor enabling running 'TicketProducer' without config files.
      /// </summary>
      /// <param name="name"></param>
      /// <param name="description"></param>
      /// <param name="device"></param>
      public TicketProducerConfig(string name, string description,
                                  Device device)
      {
         if (String.IsNullOrEmpty(name))
         {
            throw new ArgumentException("Name must not be undefined or empty!", "name");
         }
         if (String.IsNullOrEmpty(description))
         {
            throw new ArgumentException("Description must not be undefined or empty!", "description");
         }
         if (device == null)
         {
            throw new ArgumentNullException("device");
         }
         // Fields are assigned only after every argument has passed, so a throwing call leaves the
         // defaults untouched.
         _name = name;
         _description = description;
         _device = device;
      }
      /// <summary>
      /// Ctor enabling running 'TicketProducer' without config files.
      /// </summary>
      /// <param name="name"></param>
      /// <param name="description"></param>
      /// <param name="deviceConfig"></param>
      public TicketProducerConfig(string name, string description, 
                                  DeviceConfig deviceConfig)
      {     
         if (String.IsNullOrEmpty(name))
         {
            throw new ArgumentException("Name must not be undefined or empty!", "name");
         }
         if (String.IsNullOrEmpty(description))
         {
            throw new ArgumentException("Description must not be undefined or empty!", "description");
         }
         if (deviceConfig == null)
         {
            throw new ArgumentException("Device config must not be null!", "deviceConfig");
         }
         _name = name;
         _description = description;
         _deviceConfig = deviceConfig;
      }
      /// <summary>
      /// Ctor for 'TicketProducerFactory'
      /// </summary>
      /// <param name="name"></param>
      /// <param name="description"></param>
      /// <param name="claimTimeout"></param>
      /// <param name="deviceConfig"></param>
      public TicketProducerConfig(string name, string description, 
                                  int claimTimeout, DeviceConfig deviceConfig)
      {
         if (String.IsNullOrEmpty(name))
         {
            throw new ArgumentException("Name must not be undefined or empty!", "name");
         }
         if (String.IsNullOrEmpty(description))
         {
            throw new ArgumentException("Description must not be undefined or empty!", "description");
         }
         if (claimTimeout < 0)
         {
            throw new ArgumentException("Claim timeout must not be less than 0!", "deviceConfig");
         }
         if (deviceConfig == null)
         {
            throw new ArgumentException("Device config must not be null!", "deviceConfig");
         }
         _name = name;
         _description = description;
         _claimTimeout = claimTimeout;
         _deviceConfig = deviceConfig;
      }
      #endregion ctor


      //---------------------------------------------------------
      // Member information (Properties)
      //---------------------------------------------------------
      /// <summary>
      /// Gets/sets the name of the ticket producer.
      /// </summary>
      [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2208:InstantiateArgumentExceptionsCorrectly")]
      public string Name
      {
         get
         {
            return _name;
         }
         set
         {
            // Null and empty are both rejected, matching the constructors.
            if( String.IsNullOrEmpty( value ) )
            {
               throw new ArgumentException("Name must not be undefined or empty!", "Name");
            }
            _name = value;
         }
      }

      /// <summary>
      /// Gets/sets the description of the ticket producer.
      /// </summary>
      [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2208:InstantiateArgumentExceptionsCorrectly")]
      public string Description
      {
         get
         {
            return _description;
         }
         set
         {
            // Only null is rejected here, so an empty description can be set afterwards although
            // every constructor rejects it.
            if( value == null )
            {
               throw new ArgumentNullException("Description");
            }
            _description = value;   
         }
      }

      /// <summary>
      /// Gets/sets the imprint offset of the ticket printer device.
      /// </summary>
      public VectorF ImprintOffset
      {
         get
         {
            return _position;
         }
         set
         {
            _position = value;
         }
      }

      /// <summary>
      /// Gets/sets a flag if ticket production must automatically claim/claimed 
      /// device at 'InitializeTicketProduction' and release device
      /// at 'FinalizeTicketProduction'.
      /// </summary>
      public bool AutoClaiming
      {
         get
         {
            return _autoClaiming;
         }
         set
         {
            _autoClaiming = value;
         }
      }

      /// <summary>
      /// Gets a flag if ticket production must automatically initialize 
      /// device at 'InitializeTicketProduction' regardless of 'AutoInitialized'.
      /// Sets to 'true' for all environments.
      /// </summary>
      public bool AutoInitialize
      {
         get
         {
            return _autoInitialize;
         }
      }

      /// <summary>
      /// Gets/sets a timeout used for any pending claim request until timeout.
      /// Should be set to a lower value for automated environments (between 5 to 
      /// 10 sec) and to zero (infinite) to wait forever for a non-automated requests.
      /// </summary>
      public int ClaimTimeout
      {
         get
         {
            return _claimTimeout;
         }
         set
         {
            // Any value is stored, including negatives that the factory constructor would reject.
            _claimTimeout = value;
         }
      }

      /// <summary>
      /// Gets/sets a default feed timeout for situations in which no 
      /// ticket is within feed probability (e.g. ticket jam).
      /// </summary>
      public int DefaultFeedTimeout
      {
         get
         {
            return _defaultFeedTimeout;
         }
         set
         {
            // Any value is stored without a range check.
            _defaultFeedTimeout = value;
         }
      }

      /// <summary>
      /// Gets/sets the configuration object holding the
      /// IDeviceConfig object to configure the underlying DeviceController object.
      /// Composite member.
      /// </summary>
      public DeviceConfig DeviceConfig
      {
         get
         {
            return _deviceConfig;
         }
         set
         {
            // Setting this does not clear a device given to the constructor, so both can be
            // non-null afterwards.
            _deviceConfig = value;
         }
      }

      /// <summary>
      /// Gets directly the device, if used by 'TicketProducerConfi()' ctor.
      /// </summary>
      public Device Device
      {
         get
         {
            // Non-null only when the device-taking constructor was used.
            return _device;
         }
      }
   }
}
