/*
 * Second half of the partial Settings class, with an empty constructor and two empty handlers that
 * the constructor does not attach to any event.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties {
    internal sealed partial class Settings {
        
        public Settings() {
        }
        
        private void SettingChangingEventHandler(object sender, global::System.Configuration.SettingChangingEventArgs e) {
        }
        
        private void SettingsSavingEventHandler(object sender, global::System.ComponentModel.CancelEventArgs e) {
        }
    }
}
