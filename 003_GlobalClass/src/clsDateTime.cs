using System;
using System.Collections.Generic;
using Twins;
using System.Data.SqlClient;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace GlobalClass
{
    /// <summary>
    /// Groups the Persian calendar date, time and holiday data types.
    /// </summary>
    public class clsDateTime
    {
        public class clsHoliday
        {
            private bool holiday = false;

            /// <summary>
            /// تنظیم / دریافت تعطیلی
            /// True:=> تعطیل
            /// False => روز عادی
            /// </summary>
            public bool Holiday
            {
                get { return holiday; }
                set { holiday = value; }
            }
            
            private string reason = "";

            /// <summary>
            /// تنظیم / دریافت علت تعطیلی مثل پیروزی انقلاب
            /// </summary>
            public string Reason
            {
                get { return reason; }
                set { reason = value; }
            }
            private string comment = "";

            /// <summary>
            /// تنظیم / دریافت توضیح تعطیلی شامل تعطیل یا شیفت کاری شما
            /// </summary>
            public string Comment
            {
                get { return comment; }
                set { comment = value; }
            }

            /// <summary>
            /// ساختار سازنده. در صورت مسایل تعطیلی از این قسمت مطلع می شوید
            /// </summary>
            /// <param name="Holiday">پیش فرض روز تعطیلی</param>
            /// <param name="Reason">علت تعطیلی</param>
            /// <param name="Comment">توضیح تعطیلی</param>
            public clsHoliday(bool Holiday = true, string Reason = "", string Comment = "")
            {
                // With the defaults, a new instance marks the day as a holiday.
                this.Holiday = Holiday;
                this.Reason = Reason;
                this.Comment = Comment;
            }
        }
        /// <summary>
        /// يک کلاس براي کار کردن با زمان کلاس باز مي باشد
        /// </summary>
        /// <Last_review_date>1393/10/4</Last_review_date>
 
        /// <summary>
        /// يک کلاس داده از زمان است که مي توان آن را ست کرد
        /// </summary>
        public class clsTime
        {
            /// <summary>
            /// Fields start at 0, so a time that was never set reads as 00:00:00.
            /// </summary>
            private int hou;
            private int min;
            private int sec;

            /// <summary>
            /// ساختار سازنده
            /// </summary>
            public clsTime()
            {
            }

            /// <summary>
            /// ساختار سازنده با زمان شروع فعالیت
            /// </summary>
            /// <param name="Date"></param>
            public clsTime(string Time)
            {
                this.Time = Time;
            }

            /// <summary>
            /// مقدار ساعت زمان
            /// </summary>
            public int Hour
            {
                get
                {
                    return hou;
                }
                set
                {
                    // Out-of-range values are ignored without error, and the old value is kept.
                    // The same holds for Minute and Second.
                    if (ChkHour(value))
                        hou = value;
                }
            }

            /// <summary>
            /// مقدار دقیقه زمان
            /// </summary>
            public int Minute
            {
                get
                {
                    return min;
                }
                set
                {
                    if (ChkMinute(value))
                        min = value;
                }
            }

            /// <summary>
            /// مقدار ثانیه زمان
            /// </summary>
            public int Second
            {
                get
                {
                    return sec;
                }
                set
                {
                    if (ChkSecond(value))
                        sec = value;
                }
            }

            /// <summary>
            /// تبدیل رشته به مقادیر درون کلاس
            /// 10:2:3 = 10:02:03 ?
            /// </summary>
            private string Time
            {
                get
                {
                    // Pads each part to two digits. For 7, "07".Substring(0) gives "07". For 10,
                    // "010".Substring(1) gives "10".
                    return ("0" + hou.ToString()).Substring(hou.ToString().Length - 1) + ":" + ("0" + min.ToString()).Substring(min.ToString().Length - 1) + ":" + ("0" + sec.ToString()).Substring(sec.ToString().Length - 1);
                }
                set
                {
                    // A null or invalid string leaves all three parts unchanged.
                    if (value != null)
                        if (ChkTimeWithoutZero(value))
                        {
                            string[] TimeSP = value.Split(':');
                            hou = Convert.ToInt32(TimeSP[0]);
                            min = Convert.ToInt32(TimeSP[1]);
                            sec = Convert.ToInt32(TimeSP[2]);
                        }
                }
            }

            /// <summary>
            /// بررسی صحیح بودن ساعت
            /// <returns>true/false</returns>
            /// </summary>
            /// <param name="Hour"></param>
            /// <returns></returns>
            public bool ChkHour(int Hour)
            {
                return ((Hour >= 0) && (Hour < 24));
            }

            /// <summary>
            /// بررسی صحیح بودن دقیقه
            /// </summary>
            /// <returns>true/false</returns>
            /// <param name="Minute"></param>
            /// <returns></returns>
            public bool ChkMinute(int Minute)
            {
                return ((Minute >= 0) && (Minute < 60));
            }

            /// <summary>
            /// بررسی صحیح بودن ثانیه
            /// </summary>
            /// <returns>true/false</returns>
            /// <param name="Second"></param>
            /// <returns></returns>
            public bool ChkSecond(int Second)
            {
                return ((Second >= 0) && (Second < 60));
            }

            /// <summary>
            /// بررسی صحیح بود رشته تاریخ ورودی
            /// </summary>
            /// <returns>true/false</returns>
            /// <param name="Time">رشته زمان مثل 11:50:13</param>
            /// <returns></returns>
            public bool ChkTimeWithoutZero(string Time)
            {
                string[] TimeSP = Time.Split(':');
                // Needs exactly three colon-separated numeric parts, each in range. Single digits
                // are accepted, as in "10:2:3".
                return ((TimeSP.Length == 3) && (Information.IsNumeric(TimeSP[0])) && (Information.IsNumeric(TimeSP[1])) && (Information.IsNumeric(TimeSP[2])) && ChkHour(Convert.ToInt32(TimeSP[0])) && ChkMinute(Convert.ToInt32(TimeSP[1])) && ChkSecond(Convert.ToInt32(TimeSP[2])));
            }

            /// <summary>
            /// تست صحت تاریخ
            /// </summary>
            /// <returns></returns>
            public bool ChkTime(string Time)
            {
                // Length 8 accepts only the zero-padded form hh:mm:ss, so "10:2:3" fails here
                // although ChkTimeWithoutZero accepts it.
                return ((Time.Length == 8) && (ChkTimeWithoutZero(Time)));
            }


            /// <summary>
            /// تبدیل از System.DateTime به کلاس
            /// </summary>
            /// <param name="time"></param>
            public static clsTime SetTime(DateTime Time)
            {
                clsTime dt = new clsTime();
                System.Globalization.PersianCalendar PC = new System.Globalization.PersianCalendar();
                dt.Hour = PC.GetHour(Time);
                dt.Minute = PC.GetMinute(Time);
                dt.Second = PC.GetSecond(Time);
                return dt;
            }
            /// <summary>
            /// تغییر تاریخ بر اساس زمان ارائه شده
            /// </summary>
            /// <param name="date"></param> 
            public void SetMyTime(DateTime Time)
            {
                System.Globalization.PersianCalendar PC = new System.Globalization.PersianCalendar();
                this.Hour = PC.GetHour(Time);
                this.Minute = PC.GetMinute(Time);
                this.Second = PC.GetSecond(Time);
            }

            /// <summary>
            /// تغییر تاریخ بر اساس رشته زمان ارائه شده
            /// </summary>
            /// <param name="Time"></param>
            public static clsTime SetTime(string Time)
            {
                clsTime dt = new clsTime();
                dt.Time = Time;
                return dt;
            }

            /// <summary>
            /// تبدیل از کلاس به System.DateTime
            /// </summary>            
            /// <returns></returns>
            public static DateTime GetTime(clsTime time)
            {
                DateTime d = new DateTime();
                // The result carries only the time of day, on DateTime's default date.
                System.TimeSpan st = new TimeSpan(time.Hour, time.Minute, time.Second);
                d = d.Add(st);
                return d;
            }

            /// <summary>
            /// تبدیل از کلاس به System.DateTime
            /// </summary>            
            /// <returns></returns>
            public DateTime GetTime()
            {
                DateTime d = new DateTime();
                System.TimeSpan st = new TimeSpan(Hour, Minute, Second);
                d = d.Add(st);
                return d;
            }

            /// <summary>
            /// مقایسه
            /// </summary>
            /// <param name="date"></param>
            /// <returns></returns>
            public double CompareTime(clsTime Time)
            {
                // Borrows a minute when seconds go negative and an hour when minutes do. The
                // result is absolute hours with minutes as a fraction; seconds left after the
                // borrow are dropped. Example: 10:30:00 against 08:45:00 gives Ho 2 and Mi -15,
                // then Mi 45 and Ho 1, so 1.75.
                double Ho = (Hour - Time.Hour);
                double Mi = (Minute - Time.Minute);
                double Se = (Second - Time.Second);
                if (Se < 0)
                {
                    Se += 60;
                    Mi--;
                }
                if (Mi < 0)
                {
                    Mi += 60;
                    Ho--;
                }
                return (Math.Abs(Ho + (Mi / 60)));
            }
        }

        /// <summary>
        /// يک کلاس داده از تاريخ است که مي توان آن را ست کرد
        /// </summary>
        public class clsDate
        {
            /// <summary>
            /// Name tables indexed by (int)DayOfWeek, where Sunday is 0.
            /// </summary>
            private System.Collections.Generic.Dictionary<string, string[]> DayOfWeeks = new System.Collections.Generic.Dictionary<string, string[]>();
            /// <summary>
            /// ساختار سازنده
            /// </summary>
            public clsDate()
            {
                DayOfWeeks.Add("en", new string[] { "Sunday", "Monday", "Tuesday", "Wednesday", "Thursday", "Friday", "Saturday" });
                DayOfWeeks.Add("fa", new string[] { "یک شنبه", "دو شنبه", "سه شنبه", "چهار شنبه", "پنج شنبه", "جمعه", "شنبه" });
            }

            /// <summary>
            /// ساختار سازنده با تاريخ شروع
            /// </summary>
            /// <param name="date"></param>
            public clsDate(string date) : this()
            {
                Date = date;
            }

            /// <summary>
            /// ساختار سازنده با تاريخ شروع
            /// </summary>
            /// <param name="date"></param>
            public clsDate(DateTime date) : this()
            {
                SetMyDate(date);
            }

            /// <summary>
            /// The default 1200/1/1 lies outside ChkYear's range. ChkDate treats "1200/01/01" as
            /// the sign that no valid date was set.
            /// </summary>
            private int y = 1200;

            /// <summary>
            /// دریافت و تنظیم سال
            /// </summary>
            public int Year
            {
                get
                {
                    return y;
                }
                set
                {
                    // Invalid values are ignored and the old value kept. The same holds for Month
                    // and Day.
                    if (ChkYear(value))
                        y = value;
                }
            }

            private int m = 1;

            /// <summary>
            /// دریافت و تنظیم ماه
            /// </summary>
            public int Month
            {
                get
                {
                    return m;
                }
                set
                {
                    if (ChkMonth(value))
                        m = value;
                }
            }

            private int d = 1;

            /// <summary>
            /// دریافت و تنظیم روز
            /// </summary>
            public int Day
            {
                get
                {
                    return d;
                }
                set
                {
                    // ChkDay reads the current Month and Year, so set Year and Month before Day.
                    if (ChkDay(value))
                        d = value;
                }
            }

            /// <summary>
            /// دریافت و تنظیم تاریخ کامل
            /// </summary>
            public string Date
            {
                get
                {
                    // Pads the year through "000". For 1393, "0001393".Substring(3) gives "1393".
                    // The result is yyyy/MM/dd, 10 characters long for four-digit years.
                    return ("000" + y.ToString()).Substring(y.ToString().Length - 1) + "/" + ("0" + m.ToString()).Substring(m.ToString().Length - 1) + "/" + ("0" + d.ToString()).Substring(d.ToString().Length - 1);
                }
                set
                {
                    if (value != null)
                        if (ChkDateWithoutZero(value))
                        {
                            string[] DateSp = value.Split('/');
                            y = Convert.ToInt32(DateSp[0]);
                            m = Convert.ToInt32(DateSp[1]);
                            d = Convert.ToInt32(DateSp[2]);
                        }
                }
            }

            /// <summary>
            /// چک ميکند که سال ورودي کبيسه باشد يا خير
            /// </summary>
            public bool IsLeap
            {
                get
                {
                    // The Persian calendar's own rule, which mod 4 only approximates: 1395 and
                    // 1370 are leap, 1407 is not.
                    return new System.Globalization.PersianCalendar().IsLeapYear(Year);
                }
            }

            public bool IsLeapYear(int Year)
            {
                return new System.Globalization.PersianCalendar().IsLeapYear(Year);
            }

            /// <summary>
            /// اسم ماه سال
            /// </summary>
            public string MonthText
            {
                get
                {
                    string Txt = "سایر";
                    switch (Month)
                    {
                        case 1: Txt = "فروردین"; break;
                        case 2: Txt = "اردیبهشت"; break;
                        case 3: Txt = "خرداد"; break;
                        case 4: Txt = "تیر"; break;
                        case 5: Txt = "مرداد"; break;
                        case 6: Txt = "شهریور"; break;
                        case 7: Txt = "مهر"; break;
                        case 8: Txt = "آبان"; break;
                        case 9: Txt = "آذر"; break;
                        case 10: Txt = "دی"; break;
                        case 11: Txt = "بهمن"; break;
                        case 12: Txt = "اسفند"; break;
                        default: break;
                    }
                    return Txt;
                }
            }


            /// <summary>
            /// تعطیلی و توضیحات
            /// </summary>
            private clsHoliday holiday = new clsHoliday();
            public clsHoliday Holiday
            {
                get { return holiday; }
                set { holiday = value; }
            }

            /// <summary>
            /// دریافت روز هفته به انگلیسی
            /// </summary>        
            public string DayOfWeekEn
            {
                get
                {
                    // Converts through GetDate and indexes the array by the resulting DayOfWeek.
                    return DayOfWeeks["en"][(int)GetDate(this).DayOfWeek];
                }

            }

            /// <summary>
            /// دریافت روز هفته به فارسی
            /// </summary>        
            public string DayOfWeekFa
            {
                get
                {
                    return DayOfWeeks["fa"][(int)GetDate(this).DayOfWeek];
                }

            }

            /// <summary>
            /// بررسی صحیح بودن سال
            /// </summary>
            /// <returns>true/false</returns>
            /// <param name="Year"></param>
            /// <returns></returns>
            public bool ChkYear(int Year)
            {
                // Accepts 1281 through 1500 inclusive.
                return ((Year > 1280) && (!(Year > 1500)));
            }

            /// <summary>
            /// بررسی صحیح بودن Month
            /// </summary>
            /// <returns>true/false</returns>
            /// <param name="Month"></param>
            /// <returns></returns>
            public bool ChkMonth(int Month)
            {
                return ((Month >= 1) && (!(Month > 12)));
            }

            /// <summary>
            /// بررسی امکان ست کردن روز با روز ورودی
            /// </summary>
            /// <returns>true/false</returns>
            /// <param name="Day"></param>
            /// <returns></returns>
            public bool ChkDay(int Day)
            {
                // Month lengths used: months 1 to 6 allow up to 31 days, 7 to 11 up to 30, and 12
                // up to 30 in a leap year, 29 otherwise.
                if (Day < 1)
                    return false;
                else if (Year < 1280 || Year > 1500)
                    return false;
                else if (Month <= 6 && Day > 31)
                    return false;
                else if (Month > 6 && Month < 12 && Day > 30)
                    return false;
                else if (Month == 12 && IsLeap && Day > 30)
                    return false;
                else if (Month == 12 && !IsLeap && Day > 29)
                    return false;
                else
                    return true;
            }
            /// <summary>
            /// بررسی امکان ست کردن روز با روز ورودی
            /// </summary>
            /// <returns>true/false</returns>
            /// <param name="Day"></param>
            /// <returns></returns>
            public bool ChkDay(int Day, int Month, int Year)
            {
                if (Day < 1)
                    return false;
                else if (Year < 1280 || Year > 1500)
                    return false;
                else if (Month <= 6 && Day > 31)
                    return false;
                else if (Month > 6 && Month < 12 && Day > 30)
                    return false;
                else if (Month == 12 && IsLeapYear(Year) && Day > 30)
                    return false;
                else if (Month == 12 && !IsLeapYear(Year) && Day > 29)
                    return false;
                else
                    return true;
            }
            /// <summary>
            /// بررسی صحیح بود رشته تاریخ ورودی
            /// </summary>
            /// <returns>true/false</returns>
            /// <param name="Date">رشته تاریخ مثل 13920114</param>
            /// <returns></returns>
            public bool ChkDateWithoutZero(string Date)
            {
                string[] DateSp = Date.Split('/');
                // Needs three slash-separated numeric parts. The day is checked against the parsed
                // month and year, not the instance's fields.
                return ((DateSp.Length == 3) && (Information.IsNumeric(DateSp[0])) && (Information.IsNumeric(DateSp[1])) && (Information.IsNumeric(DateSp[2])) && ChkYear(Convert.ToInt32(DateSp[0])) && ChkMonth(Convert.ToInt32(DateSp[1])) && ChkDay(Convert.ToInt32(DateSp[2]), Convert.ToInt32(DateSp[1]), Convert.ToInt32(DateSp[0])));
            }

            /// <summary>
            /// بر رسی صحت تاریخ خود کلاس
            /// <returns></returns>
            /// </summary>
            public bool ChkMyDate()
            {
                // Length 10 requires the padded yyyy/MM/dd form.
                return ((Date.Length == 10) && (ChkDateWithoutZero(Date)));
            }

            /// <summary>
            /// بررسی صحیح بودن رشته تاریخ
            /// </summary>
            /// <returns>true/false</returns>
            public static bool ChkDate(string Date)
            {
                // An invalid string leaves the default date in place, so it compares equal to
                // "1200/01/01".
                return (new clsDate(Date).Date != "1200/01/01");
            }


            /// <summary>
            /// تبدیل از System.DateTime به کلاس
            /// </summary>
            /// <param name="date"></param>
            public static clsDate SetDate(DateTime date)
            {
                clsDate dt = new clsDate();
                System.Globalization.PersianCalendar PC = new System.Globalization.PersianCalendar();
                // Year and Month are set before Day because ChkDay depends on them.
                dt.Year = PC.GetYear(date);
                dt.Month = PC.GetMonth(date);
                dt.Day = PC.GetDayOfMonth(date);
                return dt;
            }

            /// <summary>
            /// تغییر تاریخ بر اساس زمان ارائه شده
            /// </summary>
            /// <param name="date"></param> 
            public void SetMyDate(DateTime date)
            {
                System.Globalization.PersianCalendar PC = new System.Globalization.PersianCalendar();
                int pYear = PC.GetYear(date);
                int pMonth = PC.GetMonth(date);
                int pDay = PC.GetDayOfMonth(date);
                // Builds an unpadded string to reuse the string validation. A date outside the
                // accepted years leaves this instance unchanged.
                string Sdate = pYear.ToString() + "/" + pMonth.ToString() + "/" + pDay.ToString();
                if (ChkDateWithoutZero(Sdate))
                {
                    this.Year = pYear;
                    this.Month = pMonth;
                    this.Day = pDay;
                }
            }

            /// <summary>
            /// تبدیل از کلاس به System.DateTime
            /// </summary>            
            /// <returns></returns>
            public static DateTime GetDate(clsDate date)
            {
                // First tries the parts as day/month/year; when that throws, it reads them as
                // year/month/day. Example: Date "1393/10/04"
                // gives year "1304" and day 1393, which throws, then falls back to year 1393,
                // month 10, day 4. A time of 01:01:01.001 is attached. Anything other than three
                // parts returns DateTime's default value.
                string[] DateSp = date.Date.Split('/');
                DateTime d = new DateTime();
                if (DateSp.Length == 3)
                {
                    try
                    {
                        // A two-digit part is read as a year of the form 13xx.
                        if (DateSp[2].Length == 2) { DateSp[2] = "13" + DateSp[2]; }

                        int year = Convert.ToInt32(DateSp[2]);
                        int month = Convert.ToInt32(DateSp[1]);
                        int day = Convert.ToInt32(DateSp[0]);
                        
                        System.Globalization.PersianCalendar pc = new System.Globalization.PersianCalendar();
                        d = pc.ToDateTime(year, month, day, 1, 1, 1, 1, 1);
                    }
                    catch
                    {
                        if (DateSp[0].Length == 2) { DateSp[0] = "13" + DateSp[0]; }

                        int year = Convert.ToInt32(DateSp[0]);
                        int month = Convert.ToInt32(DateSp[1]);
                        // A day part longer than two characters keeps only characters 2 and 3.
                        if(DateSp[2].Length >2) { DateSp[2] = DateSp[2].Substring(2, 2); }
                        int day = Convert.ToInt32(DateSp[2]);

                        System.Globalization.PersianCalendar pc = new System.Globalization.PersianCalendar();
                        try {
                            
                            d = pc.ToDateTime(year, month, day, 1, 1, 1, 1, 1);
                        }
                        catch {
                            day = Convert.ToInt32(DateSp[2].Substring(2, 2));
                            d = pc.ToDateTime(year, month, day, 1, 1, 1, 1, 1);
                        }
                    }
                }
                return d;
            }

            /// <summary>
            /// تبدیل از کلاس به System.DateTime
            /// </summary>            
            /// <returns></returns>
            public DateTime GetDate()
            {
                string[] DateSp = Date.Split('/');
                DateTime d = new DateTime();
                if (DateSp.Length == 3)
                {
                    try
                    {
                        if (DateSp[2].Length == 2) { DateSp[2] = "13" + DateSp[2]; }
                        
                        int year = Convert.ToInt32(DateSp[2]);
                        int month = Convert.ToInt32(DateSp[1]);
                        int day = Convert.ToInt32(DateSp[0]);

                        System.Globalization.PersianCalendar pc = new System.Globalization.PersianCalendar();
                        d = pc.ToDateTime(year, month, day, 1, 1, 1, 1, 1);
                    }
                    catch
                    {
                        if (DateSp[0].Length == 2) { DateSp[0] = "13" + DateSp[0]; }
                        
                        int year = Convert.ToInt32(DateSp[0]);
                        int month = Convert.ToInt32(DateSp[1]);
                        if (DateSp[2].Length > 2) { DateSp[2] = DateSp[2].Substring(2, 2); }
                        int day = Convert.ToInt32(DateSp[2]);

                        System.Globalization.PersianCalendar pc = new System.Globalization.PersianCalendar();
                        try
                        {
                            
                            d = pc.ToDateTime(year, month, day, 1, 1, 1, 1, 1);
                        }
                        catch
                        {
                            day = Convert.ToInt32(DateSp[2].Substring(2, 2));
                            d = pc.ToDateTime(year, month, day, 1, 1, 1, 1, 1);
                        }
                    }
                }
                return d;
            }

            /// <summary>
            /// مقایسه
            /// </summary>
            /// <param name="date"></param>
            /// <returns></returns>
            public int CompareDate(clsDate date)
            {
                // Gives an approximate day gap using 365-day years and 30-day months, borrowing a
                // month when the day difference is negative and a year when the month one is.
                int y = (Year - date.Year);
                int m = (Month - date.Month);
                int d = (Day - date.Day);
                if (d < 0)
                {
                    if (!(date.Month > 6)) d += 31;
                    if ((date.Month > 6) && (date.Month < 12)) d += 30;
                    if (date.Month == 12 && IsLeap) d += 30;
                    if (date.Month == 12 && !IsLeap) d += 29;
                    m--;
                }
                if (m < 0)
                {
                    m += 12;
                    y--;
                }
                return (Math.Abs((y * 365) + (m * 30) + d));
            }

            /// <summary>
            /// تغییر تاریخ بر اساس رشته تاریخ ارائه شده
            /// </summary>
            /// <param name="date"></param> 
            public static clsDate SetDate(string date)
            {
                // An invalid string returns the default date 1200/01/01 rather than throwing.
                clsDate dt = new clsDate();
                dt.Date = date;
                return dt;
            }

        }
    }
}
