using System;
using System.Globalization;

namespace Win32Library
{
	/// <summary>
	/// A time zone given by its standard offset and, where it keeps daylight time, the yearly
	/// change to and from daylight time.
	/// </summary>
	[Serializable]
	public class SimpleTimeZone : TimeZone
	{
		private TimeSpan standardOffset;
		private string standardName;
		private string standardAbbreviation;
		private TimeSpan daylightDelta;
		private string daylightName;
		private string daylightAbbreviation;
		private DaylightTimeChange daylightTimeChangeStart;
		private DaylightTimeChange daylightTimeChangeEnd;

		public SimpleTimeZone(TimeSpan standardOffset, string standardName, string standardAbbreviation)
		{
			this.standardOffset = standardOffset;
			this.standardName = standardName;
			this.standardAbbreviation = standardAbbreviation;
		}

		public SimpleTimeZone(TimeSpan standardOffset, string standardName, string standardAbbreviation,
			TimeSpan daylightDelta, string daylightName, string daylightAbbreviation,
			DaylightTimeChange daylightTimeChangeStart, DaylightTimeChange daylightTimeChangeEnd)
			: this(standardOffset, standardName, standardAbbreviation)
		{
			this.daylightDelta = daylightDelta;
			this.daylightName = daylightName;
			this.daylightAbbreviation = daylightAbbreviation;
			this.daylightTimeChangeStart = daylightTimeChangeStart;
			this.daylightTimeChangeEnd = daylightTimeChangeEnd;
		}

		public string StandardAbbreviation
		{
			get { return standardAbbreviation; }
		}

		public string DaylightAbbreviation
		{
			get { return daylightAbbreviation; }
		}

		public override string StandardName
		{
			get { return standardName; }
		}

		public override string DaylightName
		{
			get { return daylightName; }
		}

		public override DaylightTime GetDaylightChanges(int year)
		{
			if (daylightTimeChangeStart == null || daylightTimeChangeEnd == null)
			{
				return new DaylightTime(DateTime.MinValue, DateTime.MinValue, TimeSpan.Zero);
			}
			return new DaylightTime(daylightTimeChangeStart.GetDate(year), daylightTimeChangeEnd.GetDate(year), daylightDelta);
		}

		public override TimeSpan GetUtcOffset(DateTime time)
		{
			if (daylightTimeChangeStart != null && IsDaylightSavingTime(time))
			{
				return standardOffset + daylightDelta;
			}
			return standardOffset;
		}
	}

	/// <summary>
	/// The moment of a yearly change to or from daylight time: the given occurrence (1 to 4, or 5
	/// for the last) of a day of the week in a month, at a time of day.
	/// </summary>
	[Serializable]
	public class DaylightTimeChange
	{
		private int month;
		private DayOfWeek dayOfWeek;
		private int dayOfWeekIndex;
		private TimeSpan timeOfDay;

		public DaylightTimeChange(int month, DayOfWeek dayOfWeek, int dayOfWeekIndex, TimeSpan timeOfDay)
		{
			this.month = month;
			this.dayOfWeek = dayOfWeek;
			this.dayOfWeekIndex = dayOfWeekIndex;
			this.timeOfDay = timeOfDay;
		}

		public DateTime GetDate(int year)
		{
			DateTime first = new DateTime(year, month, 1);
			DateTime date = first.AddDays(((int)dayOfWeek - (int)first.DayOfWeek + 7) % 7 + (dayOfWeekIndex - 1) * 7);
			while (date.Month != month)
			{
				date = date.AddDays(-7);
			}
			return date + timeOfDay;
		}
	}
}
