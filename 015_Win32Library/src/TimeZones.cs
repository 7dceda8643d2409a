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
				if (rule == null || !zone.SupportsDaylightSavingTime || rule.DaylightTransitionStart.IsFixedDateRule || rule.DaylightTransitionEnd.IsFixedDateRule)
				{
					zones.Add(new Win32TimeZone(index, zone.DisplayName, zone.BaseUtcOffset, zone.StandardName, zone.StandardName));
				}
				else
				{
					zones.Add(new Win32TimeZone(index, zone.DisplayName, zone.BaseUtcOffset, zone.StandardName, zone.StandardName,
						rule.DaylightDelta, zone.DaylightName, zone.DaylightName,
						GetChange(rule.DaylightTransitionStart), GetChange(rule.DaylightTransitionEnd)));
				}
			}
			return (Win32TimeZone[])zones.ToArray(typeof(Win32TimeZone));
		}

		private static DaylightTimeChange GetChange(TimeZoneInfo.TransitionTime transition)
		{
			return new DaylightTimeChange(transition.Month, transition.DayOfWeek, transition.Week, transition.TimeOfDay.TimeOfDay);
		}
	}
}
