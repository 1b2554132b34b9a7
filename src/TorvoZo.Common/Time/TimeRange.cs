using System;
using System.Text;


namespace TorvoZo.Common.Time
{
    /// <summary>
    /// The TimeRange struct encapsulates a from-time and a to-time.
    /// </summary>
    [System.Serializable]
    public struct TimeRange : IComparable, ICloneable
    {
        /// <summary>
        /// Private member since this struct's state is exposed by the Start and End properties.
        /// </summary>
        private DateTime start;

        /// <summary>
        /// Private member since this struct's state is exposed by the Start and End properties.
        /// </summary>
        private DateTime end;

        /// <summary>
        /// Constructs a new TimeRange instance.
        /// </summary>
        /// <param name="start">The time instant marking the start of the considered time range.</param>
        /// <param name="end">The time instant marking the end of the considered time range.</param>
        public TimeRange(DateTime start, DateTime end)
        {
            // Start equal to End is allowed and gives an empty range; only a reversed pair is
            // rejected. DateTime comparison uses ticks alone, so Kind is not checked.
            if (start > end)
            {
                throw new ArgumentException("start date must not be greater than end date!");
            }

            this.start = start;
            this.end = end;
        }

        /// <summary>
        /// Copy constructor.
        /// </summary>
        /// <param name="other">Another TimeRange instance.</param>
        public TimeRange(TimeRange other)
        {
            this.start = other.start;
            this.end = other.end;
        }

        #region Public properties

        /// <summary>
        /// The time instant marking the start of the time range.
        /// </summary>
        public DateTime Start
        {
            get
            {
                return this.start;
            }
        }

        /// <summary>
        /// The time instant marking the end of the time range.
        /// </summary>
        public DateTime End
        {
            get
            {
                return this.end;
            }
        }

        /// <summary>
        /// A TimeSpan indicating the duration of the time range: <br />
        /// Duration = End - Start
        /// </summary>
        public TimeSpan Duration
        {
            get
            {
                return this.End - this.Start;
            }
        }

        #endregion

        public bool IsEmpty()
        {
            // After the checked constructor Start never exceeds End, so Duration is zero or
            // positive. default(TimeRange) has both at DateTime.MinValue and is empty.
            return this.Duration == TimeSpan.Zero;
        }

        /// <summary>
        /// Checks whether the specified date time value is within this time range.
        /// NOTE: Start instant is included, end instant is NOT included.
        /// </summary>
        /// <param name="dateTime"></param>
        /// <returns></returns>
        public bool IsIncluding(DateTime dateTime)
        {
            // The range is half-open. For [10:00,12:00), 10:00 is included and 12:00 is not, so an
            // empty range includes nothing.
            return (dateTime >= this.Start && dateTime < this.End);
        }

        /// <summary>
        /// Checks whether the specified TimeRange is completely within this time range.
        /// NOTE: Start instant is included, end instant is NOT included.
        /// </summary>
        /// <param name="arg"></param>
        /// <returns></returns>
        public bool IsIncluding(TimeRange arg)
        {
            // Because End is excluded, arg's End may equal this range's End and still be
            // included. That covers an identical range too.
            return this.IsIncluding(arg.Start) && arg.End <= this.End;
        }

        #region IComparable Members

        /// <summary>
        /// Implements the IComparable interface, compares start AND end instants
        /// </summary>
        /// <param name="obj"></param>
        /// <returns></returns>
        /// <exception cref="System.ArgumentException">is thrown if obj is not a TimeRange</exception>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization", "CA1303:DoNotPassLiteralsAsLocalizedParameters", MessageId = "System.ArgumentException.#ctor(System.String,System.String)")]
        public int CompareTo(object obj)
        {
            // A null reference sorts before every TimeRange.
            if (obj == null)
            {
                return 1;
            }

            if (!(obj is TimeRange))
            {
                throw new ArgumentException("obj must be a TimeRange!", "obj");
            }

            // Start decides the order and End only breaks ties, so [10,11) < [10,12) < [11,11).
            TimeRange other = (TimeRange)obj;

            // first compare start dates, if these are equal, compare end dates
            if (this.Start == other.Start)
            {
                return this.End.CompareTo(other.End);
            }
            else
            {
                return this.Start.CompareTo(other.Start);
            }
        }

        #endregion

        #region Overridden methods

        public override bool Equals(object obj)
        {
            // Unlike CompareTo, a foreign type yields false here rather than an exception.
            if (obj == null || !(obj is TimeRange))
            {
                return false;
            }

            return this.CompareTo(obj) == 0;
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }

        #endregion

        #region Public operators

        /// <summary>
        /// Returns true if 2 instances of TimeRange have the same time range, otherwise false.
        /// Therefore start instant AND end instant must be identical.
        /// </summary>
        /// <param name="range1"></param>
        /// <param name="range2"></param>
        /// <returns></returns>
        public static bool operator ==(TimeRange range1, TimeRange range2)
        {
            // range2 is boxed to reach CompareTo(object), so the type check there always passes.
            return range1.CompareTo(range2) == 0;
        }

        /// <summary>
        /// Returns true if 2 instances of TimeRange do not have the same time range, otherwise false.
        /// Therefore start instant OR end instant must not be identical.
        /// </summary>
        /// <param name="range1"></param>
        /// <param name="range2"></param>
        /// <returns></returns>
        public static bool operator !=(TimeRange range1, TimeRange range2)
        {
            return !(range1 == range2);
        }

        /// <summary>
        /// Returns true if the first instance of TimeRange is less than the second instance of TimeRange.<br />
        /// Therefore the first TimeRange's duration represents an earlier time span than that of the second TimeRange.
        /// </summary>
        /// <param name="range1"></param>
        /// <param name="range2"></param>
        /// <returns></returns>
        public static bool operator <(TimeRange range1, TimeRange range2)
        {
            return range1.CompareTo(range2) < 0;
        }

        /// <summary>
        /// Returns true if the first instance of TimeRange is greater than the second instance of TimeRange.<br />
        /// Therefore the first TimeRange's duration represents a later time span than that of the second TimeRange.
        /// </summary>
        /// <param name="range1"></param>
        /// <param name="range2"></param>
        /// <returns></returns>
        public static bool operator >(TimeRange range1, TimeRange range2)
        {
            return range1.CompareTo(range2) > 0;
        }

        #endregion
        /// <summary>
        /// Determines if 2 TimeRanges are overlapping i.e. have at least one instant in common.
        /// </summary>
        /// <param name="arg"></param>
        /// <returns></returns>
        public bool IsOverlapping(TimeRange arg)
        {
            // The End test excludes arg.Start == End so that ranges that only touch do not
            // overlap. For example, [10:00,12:00) and [12:00,14:00) give false in either
            // direction. Equal starts or equal ends count as overlap on their own. The last test
            // catches arg lying inside this range with an earlier end.
            if (arg.IsIncluding(this.Start) || (arg.IsIncluding(this.End) &&  (arg.Start != this.End)) || arg.Start == this.Start || arg.End == this.End || this.IsIncluding(arg))
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// Calculates the distance between 2 TimeRanges.
        /// </summary>
        /// <param name="arg"></param>
        /// <returns></returns>
        public TimeRange Gap(TimeRange arg)
        {
            if (this.IsOverlapping(arg))
            {
                // Overlapping ranges have no gap. The result is an empty range at
                // DateTime.MinValue, the same value as default(TimeRange).
                return new TimeRange(DateTime.MinValue, DateTime.MinValue);
            }
            else
            {
                TimeRange earlierRange, laterRange;
                // CompareTo orders by start, then by end. The ranges do not overlap here, so the
                // earlier range ends no later than the later one starts, and the constructor below
                // never throws.
                if (this.CompareTo(arg) < 0) // 'this' range starts before range, so 'this' has to be the first range in the gap
                {
                    earlierRange = this;
                    laterRange = arg;
                }
                else
                {
                    earlierRange = arg;
                    laterRange = this;
                }

                // Example: [10:00,12:00) and [15:00,16:00) give [12:00,15:00), a three-hour gap,
                // whichever of the two is this.
                return new TimeRange(earlierRange.End, laterRange.Start);
            }
        }

        /// <summary>
        /// Determines if 2 TimeRanges are abutting i. e. their overlapping is empty.
        /// </summary>
        /// <param name="arg"></param>
        /// <returns></returns>
        public bool IsAbutting(TimeRange arg)
        {
            if (this.IsOverlapping(arg))
            {
                return false;
            }
            else
            {
                // Only reached for non-overlapping ranges, so an empty gap means the earlier range
                // ends exactly where the later one starts.
                return this.Gap(arg).IsEmpty();
            }
        }

        /// <summary>
        /// Returns a TimeRange between the minimum of date time and the maximum of date time.
        /// </summary>
        public static TimeRange Unlimited
        {
            get
            {
                // End is excluded, so even this range does not include DateTime.MaxValue itself.
                return new TimeRange(DateTime.MinValue, DateTime.MaxValue);
            }
        }



        #region Overridden methods

        public override string ToString()
        {
            StringBuilder rangeAsString = new StringBuilder();
            rangeAsString.Append("from: ");
            rangeAsString.Append(this.start.ToString());
            rangeAsString.Append(" to: ");
            rangeAsString.Append(this.end.ToString());

            return rangeAsString.ToString();
        }



        #endregion


        #region ICloneable Members

        public object Clone()
        {
            // Returns a boxed copy. The fields are DateTime values, so the copy shares nothing
            // with this instance.
            return new TimeRange(this);
        }

        #endregion
    }
}
