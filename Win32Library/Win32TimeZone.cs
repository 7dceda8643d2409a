/*
 * Extends SimpleTimeZone with a numeric index and a display name. One constructor describes a zone
 * without daylight saving; the other also forwards daylight delta, names and start and end
 * transitions to the base class. Both store index and display name the same way, and ToString
 * returns the display name, so list controls show it.
 */
using System;
namespace Win32Library
{
    [Serializable]
    public class Win32TimeZone : SimpleTimeZone
    {

        /// <summary>
        /// Both fields are set only in the constructors and exposed read-only, so an instance's
        /// index and name never change after creation.
        /// </summary>
        private int _index;
        private string _displayName;
        public  Win32TimeZone(int index, string displayName, TimeSpan standardOffset, string standardName, string standardAbbreviation) : base(standardOffset, standardName, standardAbbreviation)

        {
            _index = index;
            _displayName = displayName;
        }
        
        /// <summary>
        /// Use this overload for zones with daylight saving; its arguments reach the base
        /// constructor in the same order.
        /// </summary>
        public Win32TimeZone(
                     int index,
                     string displayName,
                     TimeSpan standardOffset,
                     string standardName,
                     string standardAbbreviation,
                     TimeSpan daylightDelta,
                     string daylightName,
                     string daylightAbbreviation,
                     DaylightTimeChange daylightTimeChangeStart,
                     DaylightTimeChange daylightTimeChangeEnd) : base(standardOffset,
                                                                                     standardName,
                                                                                     standardAbbreviation,
                                                                                     daylightDelta,
                                                                                     daylightName,
                                                                                     daylightAbbreviation,
                                                                                     daylightTimeChangeStart,
                                                                                     daylightTimeChangeEnd)
        {
            _index = index;
            _displayName = displayName;
        }
        /// <summary>
        /// No range check is made; any int given to a constructor is returned unchanged.
        /// </summary>
        public int Index 
        {
            get { return _index; }
        }

        public string DisplayName
        {
            get 
            {
                return _displayName;
            }
        }

        public override string ToString()
        {
            return _displayName;
        }
    }
}
