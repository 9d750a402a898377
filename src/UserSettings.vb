Imports System.Windows.Forms

''' <summary>
''' The dialog's place and size, kept between runs with SaveSetting and read back with
''' GetSetting. Until a place is stored, the dialog opens centred at the designer's size.
''' </summary>
Module UserSettings
    Private Const APP_NAME As String = "DraftManager"
    Private Const SECTION As String = "ModelsAndDrafts"

    Friend FormFloating As Boolean = False
    Friend FormLeft As Integer = 0
    Friend FormTop As Integer = 0
    ' The designer's ClientSize of 491 x 323 with the window frame.
    Friend FormWidth As Integer = 507
    Friend FormHeight As Integer = 362

    Friend Sub ReadUserSettings()
        FormFloating = CBool(GetSetting(APP_NAME, SECTION, "Floating", CStr(FormFloating)))
        FormLeft = CInt(GetSetting(APP_NAME, SECTION, "Left", CStr(FormLeft)))
        FormTop = CInt(GetSetting(APP_NAME, SECTION, "Top", CStr(FormTop)))
        FormWidth = CInt(GetSetting(APP_NAME, SECTION, "Width", CStr(FormWidth)))
        FormHeight = CInt(GetSetting(APP_NAME, SECTION, "Height", CStr(FormHeight)))
    End Sub

    Friend Sub SaveUserSettings()
        SaveSetting(APP_NAME, SECTION, "Floating", CStr(FormFloating))
        SaveSetting(APP_NAME, SECTION, "Left", CStr(FormLeft))
        SaveSetting(APP_NAME, SECTION, "Top", CStr(FormTop))
        SaveSetting(APP_NAME, SECTION, "Width", CStr(FormWidth))
        SaveSetting(APP_NAME, SECTION, "Height", CStr(FormHeight))
    End Sub

    ''' <summary>
    ''' A floating form is put at its stored place. Otherwise, or with ResetPlace, it keeps
    ''' the designer's start position, centred on the host.
    ''' </summary>
    Friend Sub SetFormMode(ByVal Frm As Form, ByVal Appl As SolidEdgeFramework_PBU.Application, ByVal ResetPlace As Boolean, _
                           ByVal Floating As Boolean, ByVal Left As Integer, ByVal Top As Integer)
        If Floating And Not ResetPlace Then
            Frm.StartPosition = FormStartPosition.Manual
            Frm.Location = New Point(Left, Top)
        End If
    End Sub

    ''' <summary>
    ''' Takes the form's place; from then on it floats there.
    ''' </summary>
    Friend Sub GetCurrentLocation(ByVal Frm As Form, ByRef Floating As Boolean, ByRef Left As Integer, ByRef Top As Integer)
        Floating = True
        Left = Frm.Left
        Top = Frm.Top
    End Sub
End Module
