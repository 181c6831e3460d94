using System.Resources;

using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;

namespace Valnovex.SP3D.Content.Support.Symbols
{
    /// <summary>
    /// Wraps CmnLocalizer so callers do not have to repeat the HSSmartPart resource names.
    /// </summary>
    public class SmartPartLocalizer
    {
        /// <summary>
        /// Get a string for the specified identifier and assign a default message.
        /// If string was not found in the .resx or if error occures, defaults to provided defMsgStr
        /// </summary>
        /// <param name="iID">Identifier for the localized string.</param>
        /// <param name="defMsgStr">Default non-localized Message</param>
        /// <returns>The Localized string or the non-localized default</returns>
        public static string GetString(int iID, string defMsgStr)
        {
            // The ID passed in must exist in the HSSmartPart resources for the text to be
            // localized.
            return CmnLocalizer.GetString(
                iID,
                defMsgStr,
                "Valnovex.SP3D.Content.Support.Symbols.Resources.HSSmartPart",
                "HSSmartPart");
        }
    }
}
