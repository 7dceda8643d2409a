using System;
using System.Collections;
using System.Collections.ObjectModel;

namespace Win32Library
{
	/// <summary>
	/// The time zones this machine knows, with their abbreviations and daylight rules.
	/// </summary>
	public class TimeZones
	{
		public Win32TimeZone[] GetTimeZones()
		{
			ReadOnlyCollection<TimeZoneInfo> systemZones = TimeZoneInfo.GetSystemTimeZones();
			ArrayList zones = new ArrayList(systemZones.Count);
			int thisYear = DateTime.Now.Year;
			for (int index = 0; index < systemZones.Count; index++)
			{
				TimeZoneInfo zone = systemZones[index];
				TimeZoneInfo.AdjustmentRule rule = null;
				foreach (TimeZoneInfo.AdjustmentRule candidate in zone.GetAdjustmentRules())
				{
					if (candidate.DateStart.Year <= thisYear && candidate.DateEnd.Year >= thisYear && candidate.DaylightDelta != TimeSpan.Zero)
					{
						rule = candidate;
					}
				}
				if (rule == null || !zone.SupportsDaylightSavingTime)
				{
					zones.Add(new Win32TimeZone(index, zone.DisplayName, zone.BaseUtcOffset, zone.StandardName, zone.StandardName));
				}
				else
				{
					zones.Add(new Win32TimeZone(index, zone.DisplayName, zone.BaseUtcOffset, zone.StandardName, zone.StandardName,
						rule.DaylightDelta, zone.DaylightName, zone.DaylightName,
						GetChange(rule.DaylightTransitionStart, thisYear), GetChange(rule.DaylightTransitionEnd, thisYear)));
				}
			}
			return (Win32TimeZone[])zones.ToArray(typeof(Win32TimeZone));
		}

		private static DaylightTimeChange GetChange(TimeZoneInfo.TransitionTime transition, int year)
		{
			if (transition.IsFixedDateRule)
			{
				// A fixed date (Mono gives every rule so) becomes its weekday and week in this
				// year's month; a date in the month's last seven days is the last such weekday.
				DateTime date = new DateTime(year, transition.Month, Math.Min(transition.Day, DateTime.DaysInMonth(year, transition.Month)));
				int week = date.AddDays(7).Month != date.Month ? 5 : (date.Day - 1) / 7 + 1;
				return new DaylightTimeChange(transition.Month, date.DayOfWeek, week, transition.TimeOfDay.TimeOfDay);
			}
			return new DaylightTimeChange(transition.Month, transition.DayOfWeek, transition.Week, transition.TimeOfDay.TimeOfDay);
		}
	}
}
