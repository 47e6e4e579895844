''' <summary>
''' Thin wrappers over MsgBox that fix every dialog's title to one confirmation caption and pair a
''' button set (OK, OK/Cancel or Yes/No/Cancel) with an Information, Exclamation or Critical icon.
''' Each returns the MsgBoxResult so callers can branch on the button pressed.
''' </summary>
Public Module Mod_MSG

    Private Const TITLE_INFO As String = "確認メッセージ"

#Region "Infomation"
    ''' <summary>
    ''' MsgBoxStyle values are bit flags, so adding OkCancel and Information sets both the buttons
    ''' and the icon.
    ''' </summary>
    Public Function GS_OkCancelInfoMSG(ByVal strMsg As String) As MsgBoxResult
        Return MsgBox(strMsg, MsgBoxStyle.OkCancel + MsgBoxStyle.Information, TITLE_INFO)
    End Function

    Public Function GS_OkOnlyInfoMSG(ByVal strMsg As String) As MsgBoxResult
        Return MsgBox(strMsg, MsgBoxStyle.Information, TITLE_INFO)
    End Function

    Public Function GS_YesNoCancelInfoMSG(ByVal strMsg As String) As MsgBoxResult
        Return MsgBox(strMsg, MsgBoxStyle.YesNoCancel + MsgBoxStyle.Information, TITLE_INFO)
    End Function
#End Region

#Region "Exclamation"
    Public Function GS_OkCancelExclamationMSG(ByVal strMsg As String) As MsgBoxResult
        Return MsgBox(strMsg, MsgBoxStyle.OkCancel + MsgBoxStyle.Exclamation, TITLE_INFO)
    End Function

    Public Function GS_OkOnlyExclamationMSG(ByVal strMsg As String) As MsgBoxResult
        Return MsgBox(strMsg, MsgBoxStyle.Exclamation, TITLE_INFO)
    End Function
#End Region

#Region "Critical"
    Public Function GS_OkCancelCriticalMSG(ByVal strMsg As String) As MsgBoxResult
        Return MsgBox(strMsg, MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, TITLE_INFO)
    End Function

    Public Function GS_OkOnlyCriticalMSG(ByVal strMsg As String) As MsgBoxResult
        Return MsgBox(strMsg, MsgBoxStyle.Critical, TITLE_INFO)
    End Function
#End Region


End Module
