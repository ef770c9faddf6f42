/*
 * Tests check the Persian date and time types clsTime and clsDate in memory, without a database or
 * dialogs. They parse times and dates, check them against valid ranges, convert them to and from
 * DateTime, name months and weekdays, and subtract one value from another. Several expected values
 * are worked examples that show how the arithmetic rounds or borrows.
 */
using System;
using GlobalClass;
using Xunit;
using static GlobalClass.clsDateTime;

namespace Tests
{
    public class DateTimeTests
    {
        [Fact]
        public void ATimeIsParsedCheckedConvertedAndCompared()
        {
            // SetTime accepts parts without zero padding, such as "10:2:3".
            var time = clsTime.SetTime("10:2:3");
            Assert.Equal(new[] { 10, 2, 3 }, new[] { time.Hour, time.Minute, time.Second });
            Assert.Equal(new TimeSpan(10, 2, 3), time.GetTime().TimeOfDay);
            // 10:30 minus 08:45 is 1 hour 45 minutes, so CompareTime gives the difference in
            // hours: 1.75.
            Assert.Equal(1.75, clsTime.SetTime("10:30:00").CompareTime(clsTime.SetTime("08:45:00")));
            Assert.Equal(new TimeSpan(7, 8, 9), clsTime.GetTime(clsTime.SetTime(new DateTime(2024, 1, 1, 7, 8, 9))).TimeOfDay);
        }

        [Fact]
        public void TimeChecksRejectWhatIsOutOfRangeOrUnpadded()
        {
            var time = new clsTime();
            Assert.True(time.ChkTime("23:59:59"));
            // ChkTime requires two digits in each part, so it rejects "10:2:3" even though SetTime
            // accepts it.
            Assert.False(time.ChkTime("10:2:3"));
            Assert.False(time.ChkTimeWithoutZero("24:00:00"));
            // "10:60" is rejected: its minute is out of range, and it also has only two parts.
            Assert.False(time.ChkTimeWithoutZero("10:60"));
            // An hour out of range is stored as 0 rather than throwing.
            time.Hour = 25;
            Assert.Equal(0, time.Hour);
        }

        [Fact]
        public void ADateIsParsedConvertedAndNamed()
        {
            // 1 Farvardin 1403 is 20 March 2024.
            var date = new clsDate("1403/01/01");
            Assert.Equal(new DateTime(2024, 3, 20), date.GetDate().Date);
            Assert.Equal(new DateTime(2024, 3, 20), clsDate.GetDate(date).Date);
            Assert.Equal("1403/01/01", clsDate.SetDate(new DateTime(2024, 3, 20)).Date);
            Assert.Equal("1403/01/01", new clsDate(new DateTime(2024, 3, 20)).Date);
            Assert.Equal("فروردین", date.MonthText);
            Assert.Equal("اسفند", new clsDate("1403/12/01").MonthText);
            // The first day of the year is expected to be marked as a holiday.
            Assert.True(date.Holiday.Holiday);
        }

        [Fact]
        public void DayNamesFollowTheDayOfWeekInEnglishAndPersian()
        {
            // The names are indexed by DayOfWeek, where Sunday is 0; the seven days from Wednesday
            // 20 March 2024 cover every weekday once.
            string[] fa = { "یک شنبه", "دو شنبه", "سه شنبه", "چهار شنبه", "پنج شنبه", "جمعه", "شنبه" };
            for (int i = 0; i < 7; i++)
            {
                var day = new DateTime(2024, 3, 20).AddDays(i);
                var date = new clsDate(day);
                Assert.Equal(day.DayOfWeek.ToString(), date.DayOfWeekEn);
                Assert.Equal(fa[(int)day.DayOfWeek], date.DayOfWeekFa);
            }
        }

        [Fact]
        public void DateChecksFollowMonthLengthsAndLeapYears()
        {
            var date = new clsDate();
            // Day 30 of the twelfth month exists only in a leap year; the test expects 1395 and
            // 1370 to be leap years, and 1396 and 1407 not.
            Assert.True(clsDate.ChkDate("1395/12/30"));
            Assert.False(clsDate.ChkDate("1396/12/30"));
            Assert.True(clsDate.ChkDate("1370/12/30"));
            Assert.False(clsDate.ChkDate("1407/12/30"));
            Assert.Equal("1370/12/30", clsDate.SetDate(new DateTime(1992, 3, 20)).Date);
            // The seventh month has 30 days, so day 31 is rejected.
            Assert.False(clsDate.ChkDate("1400/07/31"));
            Assert.False(clsDate.ChkDate("1200/01/01"));
            Assert.True(date.IsLeapYear(1399));
            Assert.False(date.IsLeapYear(1400));
            // The unpadded date passes if ChkMyDate rejects it or if the constructor pads it to
            // "1393/05/01".
            Assert.False(new clsDate("1393/5/1").ChkMyDate() && new clsDate("1393/5/1").Date != "1393/05/01");
            // An invalid month gives "1200/01/01", which is the date ChkDate rejects above.
            Assert.Equal("1200/01/01", clsDate.SetDate("1393/13/01").Date);
        }

        [Fact]
        public void CompareDateBorrowsOnlyBelowZero()
        {
            Assert.Equal(0, new clsDate("1393/05/20").CompareDate(new clsDate("1393/05/20")));
            Assert.Equal(10, new clsDate("1393/05/20").CompareDate(new clsDate("1393/05/10")));
            // Day 1 minus day 11 is below zero, so a month is borrowed: month 5 has 31 days, and 1
            // + 31 - 11 = 21.
            Assert.Equal(21, new clsDate("1393/06/01").CompareDate(new clsDate("1393/05/11")));
            // The same day one year later is 365 days ahead.
            Assert.Equal(365, new clsDate("1394/05/20").CompareDate(new clsDate("1393/05/20")));
        }
    }
}
