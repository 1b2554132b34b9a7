/*
 * Tracks position within a stripe of tickets. Length is the ticket count, Current is the 1-based
 * ticket in hand, and 0 means none has been taken yet. Callers advance with MoveNext or set
 * Current, then ask whether the current ticket is the last, the next to last, or any earlier one.
 * With Current at 0, all three answers are false.
 */
using System;
using System.Text;

namespace TorvoZo.Devices
{
    [Serializable]
    public class TicketStripe : ICloneable
    {
        private int _length = 1;
        private int _current = 0;

        public TicketStripe()
        {
        }

        public TicketStripe(int length)
        {
            if (length < 1)
            {
                throw new ArgumentException("value of 'length' must be at least 1", "length");
            }

            _length = length;
        }

        public int Length
        {
            get
            {
                return _length;
            }

            set
            {
                if (value < 1)
                {
                    throw new ArgumentException("value of 'count' must be at least 1", "value");
                }

                _length = value;
            }
        }

		[Obsolete("use property 'Length' instead!")]
        public int Count
        {
			get
			{
				return _length;
			}

			set
			{
                if (value < 1)
                {
                    throw new ArgumentException("value of 'count' must be at least 1", "value");
                }

				_length = value;
			}
        }

        public int Current
        {
            get
            {
                return _current;
            }

            set
            {
                // 0 and negatives throw, so once a ticket is taken the stripe can't be set back to
                // "no ticket". Values above Length are accepted and make all three predicates
                // false.
                if (value <= 0)
                {
                    throw new ArgumentException("Current");
                }
                _current = value;
            }
        }

        public bool IsNextToLastTicket
        {
            get
            {
                return (_current > 0 && _current + 1 == _length);
            }
        }

        public bool IsLastTicket
        {
            get
            {
                return (_current > 0 && _current == _length);
            }
        }

        public bool IsOtherTicket
        {
            get
            {
                // For Length 3: Current 1 is an other ticket, 2 is the next to last and 3 is the
                // last. Exactly one predicate holds for each Current from 1 to Length.
                return (_current > 0 && (_current + 2) <= _length);
            }
        }

        public void MoveNext()
        {
            // Has no upper bound, so moving past Length leaves all predicates false.
            _current++;
        }

        public override string ToString()
        {
            StringBuilder sb = new StringBuilder();

            sb.Append("TicketStripe {");
            sb.Append(" Length=");
            sb.Append(_length);
            sb.Append(" Current=");
            sb.Append(_current);
            sb.Append("} ");

            return sb.ToString();
        }

        #region ICloneable Member

        /// <summary>
        /// Copies both fields; a null argument throws NullReferenceException on the first field
        /// read. Clone relies on this constructor.
        /// </summary>
        public TicketStripe(TicketStripe obj)
        {
            _length = obj._length;
            _current = obj._current;
        }

        public object Clone()
        {
            return new TicketStripe(this);
        }

        #endregion
    }
}
