namespace TorvoZo.Common
{
    using System;

    /// <summary>
    /// Unit of a <see cref="Quantity"/>. Units of one dimension (time in fixed steps, calendar
    /// months) convert into each other; other units only into themselves.
    /// </summary>
    [Serializable]
    public sealed class QuantityUnit
    {
        private readonly string unitName;
        private readonly string dimension;
        private readonly decimal factor;

        public static readonly QuantityUnit ItemQuantityUnit = new QuantityUnit("item", "item", 1M);
        public static readonly QuantityUnit MillisecondQuantityUnit = new QuantityUnit("ms", "time", 1M);
        public static readonly QuantityUnit SecondQuantityUnit = new QuantityUnit("s", "time", 1000M);
        public static readonly QuantityUnit MinuteQuantityUnit = new QuantityUnit("min", "time", 60000M);
        public static readonly QuantityUnit HourQuantityUnit = new QuantityUnit("h", "time", 3600000M);
        public static readonly QuantityUnit DayQuantityUnit = new QuantityUnit("d", "time", 86400000M);
        public static readonly QuantityUnit WeekQuantityUnit = new QuantityUnit("wk", "time", 604800000M);
        public static readonly QuantityUnit MonthQuantityUnit = new QuantityUnit("mo", "month", 1M);
        public static readonly QuantityUnit YearQuantityUnit = new QuantityUnit("yr", "month", 12M);
        public static readonly QuantityUnit PointQuantityUnit = new QuantityUnit("pt", "point", 1M);
        public static readonly QuantityUnit ValuePursePointQuantityUnit = new QuantityUnit("vpt", "valuepurse", 1M);
        public static readonly QuantityUnit SeasonQuantityUnit = new QuantityUnit("season", "season", 1M);
        public static readonly QuantityUnit UsageQuantityUnit = new QuantityUnit("x", "usage", 1M);

        private QuantityUnit(string unitName, string dimension, decimal factor)
        {
            this.unitName = unitName;
            this.dimension = dimension;
            this.factor = factor;
        }

        public string UnitName
        {
            get { return this.unitName; }
        }

        /// <summary>
        /// Converts a quantity into the given unit of the same dimension.
        /// </summary>
        /// <exception cref="ArgumentException">The units cannot be converted into each other.</exception>
        public static Quantity Convert(Quantity quantity, QuantityUnit quantityUnit)
        {
            if (quantityUnit == null)
            {
                throw new ArgumentNullException("quantityUnit");
            }
            if (quantity.QuantityUnit == quantityUnit)
            {
                return quantity;
            }
            if (quantity.QuantityUnit == null || quantity.QuantityUnit.dimension != quantityUnit.dimension)
            {
                throw new ArgumentException("cannot convert " + quantity.ToString() + " to " + quantityUnit.unitName, "quantityUnit");
            }
            return new Quantity(quantity.Number * quantity.QuantityUnit.factor / quantityUnit.factor, quantityUnit);
        }

        public override string ToString()
        {
            return this.unitName;
        }
    }
}
