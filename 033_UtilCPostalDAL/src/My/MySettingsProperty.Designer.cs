namespace Util.CPostal.DAL.My {
    
    
    [global::Microsoft.VisualBasic.CompilerServices.StandardModuleAttribute()]
    [global::Microsoft.VisualBasic.HideModuleNameAttribute()]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    internal sealed class MySettingsProperty {
        
        [global::System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")]
        internal static global::Util.CPostal.DAL.My.MySettings Settings {
            get {
                return global::Util.CPostal.DAL.My.MySettings.Default;
            }
        }
    }
}
