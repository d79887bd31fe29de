/*
 * Exposes the shared default settings object as Settings, returning MySettings.Default on each
 * read instead of storing a reference of its own.
 */
namespace AddGPSLayer.My
{
    [global::Microsoft.VisualBasic.HideModuleName()]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::Microsoft.VisualBasic.CompilerServices.StandardModule()]
    internal sealed class MySettingsProperty
    {
        [global::System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")]
        internal static global::AddGPSLayer.My.MySettings Settings
        {
            get
            {
                return global::AddGPSLayer.My.MySettings.Default;
            }
        }
    }
}
