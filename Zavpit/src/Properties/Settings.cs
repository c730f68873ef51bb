/*
 * Holds three user-scoped values that the base class keeps per user; each property reads and
 * writes the base indexer under a key matching its own name.
 */
using System.Configuration;
using System.Drawing;

namespace Zavpit.Properties
{
    /// <summary>
    /// The program's look: text colour, background colour and font.
    /// </summary>
    internal sealed class Settings : ApplicationSettingsBase
    {
        /// <summary>
        /// Synchronized wraps the single instance so that access from several threads is
        /// serialized.
        /// </summary>
        static readonly Settings defaultInstance = (Settings)Synchronized(new Settings());

        public static Settings Default { get { return defaultInstance; } }

        [UserScopedSetting, DefaultSettingValue("128, 64, 0")]
        public Color FontColor { get { return (Color)this["FontColor"]; } set { this["FontColor"] = value; } }

        [UserScopedSetting, DefaultSettingValue("Control")]
        public Color BackColor { get { return (Color)this["BackColor"]; } set { this["BackColor"] = value; } }

        [UserScopedSetting, DefaultSettingValue("Comic Sans MS, 9.75pt")]
        public Font FontStyle { get { return (Font)this["FontStyle"]; } set { this["FontStyle"] = value; } }
    }
}
