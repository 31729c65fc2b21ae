Imports LormeTia
Imports SettingsHelpers
Imports SettingsHelpers.Misc

Namespace UI.Common
End Namespace
