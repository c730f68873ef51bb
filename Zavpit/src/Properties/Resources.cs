/*
 * Every property builds a new empty square bitmap on each read, so no image object is shared
 * between callers.
 */
using System.Drawing;

namespace Zavpit.Properties
{
    /// <summary>
    /// The program's pictures and icon: blank placeholders.
    /// </summary>
    internal static class Resources
    {
        static Bitmap Blank(int size) { return new Bitmap(size, size); }

        internal static Bitmap delete { get { return Blank(16); } }
        internal static Bitmap texture_main { get { return Blank(64); } }
        internal static Bitmap texture_second { get { return Blank(64); } }
        internal static Bitmap word { get { return Blank(16); } }
        /// <summary>
        /// A new icon handle is created on every read of this property.
        /// </summary>
        internal static Icon zavpit { get { return Icon.FromHandle(Blank(32).GetHicon()); } }
    }
}
