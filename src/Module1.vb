Option Explicit On 
Imports System.Web.UI
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI.WebControls

Partial Module Module1

    Public TEMP_TABLE_ID As String
    Public my_random_table As String
    ''' <summary>
    ''' Builds the temporary table name only once per session; later calls, even with another ID,
    ''' keep the first name. A blank ID becomes WEBREPORT.
    ''' </summary>
    Sub RANDOMIZE_TMP_TABLE(Optional ByVal ID As String = "")
        If Trim(System.Web.HttpContext.Current.Session("random_table")) = "" Then

            If Trim(ID) = "" Then ID = "WEBREPORT"

            Randomize()
            Randomize(Timer)
            ' Rnd 0.25 gives 250000, so the name is TEMP_TABLE_ID & "TMP250000WEBREPORT".
            System.Web.HttpContext.Current.Session("random_table") = Rnd() * 1000000
            my_random_table = TEMP_TABLE_ID & "TMP" & Trim(System.Web.HttpContext.Current.Session("random_table")) & Trim(ID)
            ' Names over 31 characters keep only their first 31.
            If Len(my_random_table) > 31 Then
                my_random_table = Mid(my_random_table, 1, 31)
            End If
        End If
    End Sub

    ''' <summary>
    ''' What JWGL_LOG keeps in place of a user's password: a PBKDF2 hash salted with the user name,
    ''' 20 characters long, so that the password itself is stored and shown nowhere.
    ''' </summary>
    Function PasswordHash(ByVal user As String, ByVal password As String) As String
        Using pbkdf2 As New System.Security.Cryptography.Rfc2898DeriveBytes(password, System.Text.Encoding.UTF8.GetBytes("JWGL_LOG" & user), 10000)
            Return Convert.ToBase64String(pbkdf2.GetBytes(15))
        End Using
    End Function

End Module
