using System;
namespace TorvoZo.Devices
{
    /// <summary>
    /// Magnetic track info contains magenetic track sample values and all necesary track settings.
    /// </summary>
    public class MagneticTrackInfo
    {
        #region fields
        private int _samplesSize;
        private byte _timeFilter;
        private byte _noise;
        private byte _signalFilter;
        private int _trigger;
        private byte _speed;
        private byte _acceleration;
        private int _tracks;

        private byte _track05;
        private byte _track16;
        private byte _track27;
        private byte _track38;
        private byte _track49;

        /// <summary>
        /// Starts empty rather than null, and the setter rejects null, so SamplesArray is never
        /// null.
        /// </summary>
        private byte[] _samplesArray = new byte[0];
        #endregion

        #region construction and destruction
        /// <summary>
        /// Constructs the default instance,
        /// </summary>
        public MagneticTrackInfo() { }


        /// <summary>
        /// Constructs a new instance.
        /// </summary>
        public MagneticTrackInfo(Int32 samplesSize, byte timeFilter, byte noise, byte signalFilter, Int32 trigger, byte speed, byte acceleration, byte tracks,
            byte track05, byte track16, byte track27, byte track38, byte track49)
        {
            // The default constructor leaves every setting at zero.
            _samplesSize = samplesSize;
            _timeFilter = timeFilter;
            _noise = noise;
            _signalFilter = signalFilter;
            _trigger = trigger;
            _speed = speed;
            _acceleration = acceleration;
            // The constructor takes tracks as a byte, but the Tracks property accepts any Int32,
            // so values above 255 can only be set through the property.
            _tracks = tracks;

            _track05 = track05;
            _track16 = track16;
            _track27 = track27;
            _track38 = track38;
            _track49 = track49;
        }

        #endregion

        #region public properties

        /// <summary>
        /// Gets or sets the samples array.
        /// </summary>
        public byte[] SamplesArray
        {
            get
            {
                return _samplesArray;
            }
            set
            {
                if (value == null)
                {
                    throw new ArgumentNullException("value");
                }
                // The array is stored by reference. Later changes by the caller show through, and
                // nothing ties its length to SamplesSize.
                _samplesArray = value;
            }
        }


        /// <summary>
        /// Gets or sets the samples size.
        /// </summary>
        public Int32 SamplesSize
        {
            get
            {
                return _samplesSize;
            }
            set
            {
                _samplesSize = value;
            }
        }


        /// <summary>
        /// Gets or sets the time filter.
        /// </summary>
        public byte TimeFilter
        {
            get
            {
                return _timeFilter;
            }
            set
            {
                _timeFilter = value;
            }
        }


        /// <summary>
        /// Gets or sets the noise.
        /// </summary>
        public byte Noise
        {
            get
            {
                return _noise;
            }
            set
            {
                _noise = value;
            }
        }


        /// <summary>
        /// Gets or sets the signal filter.
        /// </summary>
        public byte SignalFilter
        {
            get
            {
                return _signalFilter;
            }
            set
            {
                _signalFilter = value;
            }
        }


        /// <summary>
        /// Gets or sets the trigger.
        /// </summary>
        public Int32 Trigger
        {
            get
            {
                return _trigger;
            }
            set
            {
                _trigger = value;
            }
        }


        /// <summary>
        /// Gets or sets the AD trigger.
        /// </summary>
        public Int32 ADTrigger
        {
            get
            {
                // Trigger and ADTrigger share one field. Setting either one changes both.
                return _trigger;
            }
            set
            {
                _trigger = value;
            }
        }


        /// <summary>
        /// Gets or sets the speed.
        /// </summary>
        public byte Speed
        {
            get
            {
                return _speed;
            }
            set
            {
                _speed = value;
            }
        }


        /// <summary>
        /// Gets or sets the acceleration.
        /// </summary>
        public byte Acceleration
        {
            get
            {
                return _acceleration;
            }
            set
            {
                _acceleration = value;
            }
        }


        /// <summary>
        /// Gets or sets the tracks.
        /// </summary>
        public Int32 Tracks
        {
            get
            {
                return _tracks;
            }
            set
            {
                _tracks = value;
            }
        }


        /// <summary>
        /// Gets or sets the track 05.
        /// </summary>
        public byte Track05
        {
            get
            {
                return _track05;
            }
            set
            {
                _track05 = value;
            }
        }

        /// <summary>
        /// Gets or sets the track 16.
        /// </summary>
        public byte Track16
        {
            get
            {
                return _track16;
            }
            set
            {
                _track16 = value;
            }
        }

        /// <summary>
        /// Gets or sets the track 27.
        /// </summary>
        public byte Track27
        {
            get
            {
                return _track27;
            }
            set
            {
                _track27 = value;
            }
        }

        /// <summary>
        /// Gets or sets the track 38.
        /// </summary>
        public byte Track38
        {
            get
            {
                return _track38;
            }
            set
            {
                _track38 = value;
            }
        }

        /// <summary>
        /// Gets or sets the track 49.
        /// </summary>
        public byte Track49
        {
            get
            {
                return _track49;
            }
            set
            {
                _track49 = value;
            }
        }

        #endregion
    }
}
