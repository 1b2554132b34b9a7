using System;
using Torvozo.PresentationLayer;
using Xunit;

namespace TorvoZo.Tests
{
    public class DateDataTests
    {
        // A date field shown for a value the user has not touched: it keeps its time of day and
        // stays unmodified.
        [Fact]
        public void ADateShownInTheCalendarIsNotWrittenBack()
        {
            var start = new DateTime(2024, 3, 5, 14, 30, 0);
            var manager = new DateTimeDataControlManager("Valid from", start, false, false, new DateTime(2000, 1, 1), new DateTime(2030, 12, 31), DateTimeTypeEnum.Date);

            using (var control = new ControlDateData(manager))
            {
                Assert.Equal(start, manager.Value);
                Assert.False(manager.Modified);
            }
        }
    }
}
