Imports Cylaza.Mediware.CAS.Core

Namespace Cylaza.Mediware.CAS.Domain

    ''' <summary>
    ''' GetHospitalSettings returns a new HospitalSettingsDto on each call, reading no input and
    ''' keeping no state.
    ''' </summary>
    Public Class SettingsBLL

        Public Function GetHospitalSettings() As HospitalSettingsDto
            Return New HospitalSettingsDto()
        End Function

    End Class

End Namespace
