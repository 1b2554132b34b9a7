/*
 * Represents an amount paired with a unit, where a null unit marks the unitless Zero value that
 * only the private constructor and default(Quantity) produce. Comparison and arithmetic operators
 * first deal with matching units and null units, then convert the right operand into the left
 * operand's unit through QuantityUnit.Convert, so results carry the left unit. ToString builds a
 * truncated integer number and an English singular or plural unit name. CompareTo is built on the
 * < and > operators, and GetHashCode is constant so that quantities equal across units still hash
 * alike.
 */
namespace TorvoZo.Common
{
    using System;
    using System.Diagnostics;
    using System.Diagnostics.CodeAnalysis;
    using System.Runtime.InteropServices;

    [Serializable, DebuggerDisplay("{Number} {QuantityUnit.UnitName}"), StructLayout(LayoutKind.Sequential)]
    public struct Quantity : IComparable
    {
        private decimal number;
        /// <summary>
        /// Null only for Zero or default(Quantity), because the public constructor rejects null;
        /// the operators below treat a null unit as a special case instead of converting it.
        /// </summary>
        private QuantityUnit quantityUnit;
        /// <summary>
        /// A zero with no unit; as an operand of + it leaves the other operand unchanged,
        /// subtracting from it negates the other operand, and * with it yields Zero.
        /// </summary>
        public static Quantity Zero
        {
            get
            {
                return new Quantity((decimal) 0M);
            }
        }
        public Quantity(decimal number, QuantityUnit quantityUnit)
        {
            if (quantityUnit == null)
            {
                throw new ArgumentNullException("quantityUnit");
            }
            this.number = number;
            this.quantityUnit = quantityUnit;
        }

        /// <summary>
        /// Leaves the unit null, which the public constructor forbids; within this struct it is
        /// called only by Zero.
        /// </summary>
        private Quantity(decimal number)
        {
            this.number = number;
            this.quantityUnit = null;
        }

        public decimal Number
        {
            get
            {
                return this.number;
            }
        }
        public QuantityUnit QuantityUnit
        {
            get
            {
                return this.quantityUnit;
            }
        }
        /// <summary>
        /// Joins the "N" and "U" forms with a space, so 2.5 with the hour unit gives "2 hours"; a
        /// unitless quantity gives "null" without formatting.
        /// </summary>
        public override string ToString()
        {
            if (this.quantityUnit == null)
            {
                return "null";
            }
            return (this.ToString("N") + " " + this.ToString("U"));
        }
        /// <summary>
        /// Accepts only "N" for the number and "U" for the unit name; any other format, null
        /// included, throws ArgumentOutOfRangeException.
        /// </summary>
        [SuppressMessage("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity")]
        public string ToString(string format)
        {
            if (format == "N")
            {
                // Casting to int drops the fraction toward zero, so 2.7 prints as "2" and -2.7 as
                // "-2", and a number outside the int range throws OverflowException. This branch
                // runs before the null-unit check, so Zero formats as "0".
                return ((int) this.number).ToString(System.Globalization.NumberFormatInfo.CurrentInfo);
            }
            if (format != "U")
            {
                throw new ArgumentOutOfRangeException("format", "unknown formatter: " + format);
            }
            if (this.quantityUnit == null)
            {
                return "null";
            }
            // Singular names apply only when the number is exactly 1; 0, 2 and 0.5 all take plural
            // names. Decimal equality ignores scale, so 1.00M also counts as 1.
            if (this.Number == 1M)
            {
                if (this.QuantityUnit == QuantityUnit.ItemQuantityUnit)
                {
                    return "item";
                }
                if (this.QuantityUnit == QuantityUnit.MillisecondQuantityUnit)
                {
                    return "millisecond";
                }
                if (this.QuantityUnit == QuantityUnit.SecondQuantityUnit)
                {
                    return "second";
                }
                if (this.QuantityUnit == QuantityUnit.MinuteQuantityUnit)
                {
                    return "minute";
                }
                if (this.QuantityUnit == QuantityUnit.HourQuantityUnit)
                {
                    return "hour";
                }
                if (this.QuantityUnit == QuantityUnit.DayQuantityUnit)
                {
                    return "day";
                }
                if (this.QuantityUnit == QuantityUnit.WeekQuantityUnit)
                {
                    return "week";
                }
                if (this.QuantityUnit == QuantityUnit.MonthQuantityUnit)
                {
                    return "month";
                }
                if (this.QuantityUnit == QuantityUnit.YearQuantityUnit)
                {
                    return "year";
                }
                if (this.QuantityUnit == QuantityUnit.PointQuantityUnit)
                {
                    return "point";
                }
                if (this.QuantityUnit == QuantityUnit.ValuePursePointQuantityUnit)
                {
                    return "valuepurse point";
                }
                if (this.QuantityUnit == QuantityUnit.SeasonQuantityUnit)
                {
                    return "season";
                }
                // The usage unit prints "x" in both singular and plural.
                if (this.QuantityUnit == QuantityUnit.UsageQuantityUnit)
                {
                    return "x";
                }
                // Units not listed fall back to their UnitName, the same text for singular and
                // plural.
                return this.QuantityUnit.UnitName;
            }
            if (this.QuantityUnit == QuantityUnit.ItemQuantityUnit)
            {
                return "items";
            }
            if (this.QuantityUnit == QuantityUnit.MillisecondQuantityUnit)
            {
                return "milliseconds";
            }
            if (this.QuantityUnit == QuantityUnit.SecondQuantityUnit)
            {
                return "seconds";
            }
            if (this.QuantityUnit == QuantityUnit.MinuteQuantityUnit)
            {
                return "minutes";
            }
            if (this.QuantityUnit == QuantityUnit.HourQuantityUnit)
            {
                return "hours";
            }
            if (this.QuantityUnit == QuantityUnit.DayQuantityUnit)
            {
                return "days";
            }
            if (this.QuantityUnit == QuantityUnit.WeekQuantityUnit)
            {
                return "weeks";
            }
            if (this.QuantityUnit == QuantityUnit.MonthQuantityUnit)
            {
                return "months";
            }
            if (this.QuantityUnit == QuantityUnit.YearQuantityUnit)
            {
                return "years";
            }
            if (this.QuantityUnit == QuantityUnit.PointQuantityUnit)
            {
                return "points";
            }
            if (this.QuantityUnit == QuantityUnit.ValuePursePointQuantityUnit)
            {
                return "valuepurse points";
            }
            if (this.QuantityUnit == QuantityUnit.SeasonQuantityUnit)
            {
                return "seasons";
            }
            if (this.QuantityUnit == QuantityUnit.UsageQuantityUnit)
            {
                return "x";
            }
            return this.QuantityUnit.UnitName;
        }

        /// <summary>
        /// Delegates to ==, so quantities in different but convertible units can be equal; any
        /// non-Quantity argument, including null, gives false.
        /// </summary>
        public override bool Equals(object obj)
        {
            return (((obj is Quantity) && (this == ((Quantity) obj))));
        }

        public static bool operator ==(Quantity quantity1, Quantity quantity2)
        {
            // Units that compare equal are compared by number alone, without conversion.
            if (quantity1.QuantityUnit == quantity2.QuantityUnit)
            {
                return (quantity1.Number == quantity2.Number);
            }
            // A null unit on one side makes the result false, so Zero does not equal a zero that
            // has a unit.
            if ((quantity1.QuantityUnit == null) || (quantity2.QuantityUnit == null))
            {
                return false;
            }
            // Converts quantity2 into quantity1's unit and requires an exact decimal match with
            // quantity1's number.
            if (Common.QuantityUnit.Convert(quantity2, quantity1.QuantityUnit).Number == quantity1.Number)
            {
                return true;
            }
            return false;
        }

        public static bool operator <(Quantity quantity1, Quantity quantity2)
        {
            if (quantity1.QuantityUnit == quantity2.QuantityUnit)
            {
                return (quantity1.Number < quantity2.Number);
            }
            // A unitless left side ranks below any quantity with a unit whatever the numbers, so
            // Zero < -5 items is true; a unitless right side makes the result false.
            if (quantity1.QuantityUnit == null)
            {
                return true;
            }
            if (quantity2.QuantityUnit == null)
            {
                return false;
            }
            // As in ==, the comparison happens in quantity1's unit after converting quantity2.
            if (quantity1.Number < Common.QuantityUnit.Convert(quantity2, quantity1.QuantityUnit).Number)
            {
                return true;
            }
            return false;
        }

        public static bool operator >(Quantity quantity1, Quantity quantity2)
        {
            if (quantity1.QuantityUnit == quantity2.QuantityUnit)
            {
                return (quantity1.Number > quantity2.Number);
            }
            // Mirrors <: once the units differ, a null left unit returns false and a null right
            // unit returns true.
            if (quantity1.QuantityUnit == null)
            {
                return false;
            }
            if (quantity2.QuantityUnit == null)
            {
                return true;
            }
            if (quantity1.Number > Common.QuantityUnit.Convert(quantity2, quantity1.QuantityUnit).Number)
            {
                return true;
            }
            return false;
        }

        public static bool operator <=(Quantity quantity1, Quantity quantity2)
        {
            if (quantity1.QuantityUnit == quantity2.QuantityUnit)
            {
                return (quantity1.Number <= quantity2.Number);
            }
            // Null units rank as in <, so Zero <= any quantity with a unit holds; >= below applies
            // the same rule in reverse.
            if (quantity1.QuantityUnit == null)
            {
                return true;
            }
            if (quantity2.QuantityUnit == null)
            {
                return false;
            }
            if (quantity1.Number <= Common.QuantityUnit.Convert(quantity2, quantity1.QuantityUnit).Number)
            {
                return true;
            }
            return false;
        }

        public static bool operator >=(Quantity quantity1, Quantity quantity2)
        {
            if (quantity1.QuantityUnit == quantity2.QuantityUnit)
            {
                return (quantity1.Number >= quantity2.Number);
            }
            if (quantity1.QuantityUnit == null)
            {
                return false;
            }
            if (quantity2.QuantityUnit == null)
            {
                return true;
            }
            if (quantity1.Number >= Common.QuantityUnit.Convert(quantity2, quantity1.QuantityUnit).Number)
            {
                return true;
            }
            return false;
        }

        public static bool operator !=(Quantity quantity1, Quantity quantity2)
        {
            return !(quantity1 == quantity2);
        }

        public static Quantity operator +(Quantity quantity1, Quantity quantity2)
        {
            // A unitless operand acts as identity: the other operand is returned as it is.
            if (quantity1.quantityUnit == null)
            {
                return quantity2;
            }
            if (quantity2.quantityUnit == null)
            {
                return quantity1;
            }
            // The sum takes quantity1's unit, so adding minutes to hours yields hours, with the
            // minutes converted first.
            return new Quantity(quantity1.Number + Common.QuantityUnit.Convert(quantity2, quantity1.QuantityUnit).Number, quantity1.QuantityUnit);
        }

        public static Quantity Add(Quantity quantity1, Quantity quantity2)
        {
            return (quantity1 + quantity2);
        }

        public static Quantity operator -(Quantity quantity1, Quantity quantity2)
        {
            // Subtracting from Zero returns the negation of quantity2, not quantity2 itself.
            if (quantity1.quantityUnit == null)
            {
                return -quantity2;
            }
            if (quantity2.quantityUnit == null)
            {
                return quantity1;
            }
            return new Quantity(quantity1.Number - Common.QuantityUnit.Convert(quantity2, quantity1.QuantityUnit).Number, quantity1.QuantityUnit);
        }

        public static Quantity Subtract(Quantity quantity1, Quantity quantity2)
        {
            return (quantity1 - quantity2);
        }

        public static Quantity operator -(Quantity quantity)
        {
            // Zero is returned directly because the public constructor below would throw on its
            // null unit; a quantity with a unit, even with number 0, is negated through the
            // constructor.
            if (quantity == Quantity.Zero)
            {
                return Quantity.Zero;
            }
            return new Quantity(quantity.Number * -1M, quantity.quantityUnit);
        }

        public static Quantity Negate(Quantity quantity)
        {
            return (-quantity);
        }

        public static Quantity operator *(Quantity quantity1, Quantity quantity2)
        {
            // Either operand being unitless gives Zero rather than the other operand, unlike + and
            // -.
            if ((quantity1.quantityUnit == null) || (quantity2.quantityUnit == null))
            {
                return Quantity.Zero;
            }
            // The product keeps quantity1's unit, and quantity2's number is converted into that
            // unit before multiplying.
            return new Quantity(quantity1.Number * Common.QuantityUnit.Convert(quantity2, quantity1.QuantityUnit).Number, quantity1.QuantityUnit);
        }

        public static Quantity Multiply(Quantity quantity1, Quantity quantity2)
        {
            return (quantity1 * quantity2);
        }

        public static Quantity operator /(Quantity quantity1, Quantity quantity2)
        {
            // Only the left unit is checked; the right operand goes straight to
            // QuantityUnit.Convert.
            if (quantity1.quantityUnit == null)
            {
                throw new ArgumentException("Quantities with unit = null can't be divided!", "quantity1");
            }
            // Decimal division throws DivideByZeroException when the converted divisor is 0.
            return new Quantity(quantity1.Number / Common.QuantityUnit.Convert(quantity2, quantity1.QuantityUnit).Number, quantity1.QuantityUnit);
        }

        public static Quantity Divide(Quantity quantity1, Quantity quantity2)
        {
            return (quantity1 / quantity2);
        }

        /// <summary>
        /// Returns the same value for every quantity, since equal quantities may carry different
        /// units and numbers.
        /// </summary>
        public override int GetHashCode()
        {
            return 0;
        }

        /// <summary>
        /// Orders by &lt; and then &gt;, returning 0 when neither holds; any non-Quantity argument,
        /// including null, returns -1.
        /// </summary>
        public int CompareTo(object obj)
        {
            if ((obj is Quantity))
            {
                Quantity quantity = (Quantity) obj;
                if (this < quantity)
                {
                    return -1;
                }
                if (this > quantity)
                {
                    return 1;
                }
                return 0;
            }
            return -1;
        }
    }
}
