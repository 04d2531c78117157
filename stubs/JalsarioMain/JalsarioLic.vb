' Stand-in for the maker's licence-file verifier (JalsarioMain.JalsarioLic; OikemaMain.OikemaLic is
' another name of the same class). The real verifier decodes a licence file bound to a machine; no
' such licence exists here, so every check refuses: the verify functions return a value that never
' differs from the reference by the constant the callers require, and no product is licensed.

Public Class JalsarioLic

    ''' <summary>When False the verifier reports what it refused (on the trace, not in a window).</summary>
    Public Property SilentMode As Boolean = True

    ''' <summary>Product number the next GetProductLicensed call checks (-1 = any).</summary>
    Public Property ProductToVerify As Integer = -1

    ''' <summary>Product named by the last licence accepted; empty, as none is.</summary>
    Public ReadOnly Property ProductID As String
        Get
            Return m_strProductID
        End Get
    End Property

    ''' <summary>End of support of the last licence accepted; Date.MinValue, as none is.</summary>
    Public ReadOnly Property EndSupportDate As Date
        Get
            Return m_dtEndSupport
        End Get
    End Property

    Private m_strProductID As String = ""
    Private m_dtEndSupport As Date = Date.MinValue

    ''' <summary>Checks a licence file. Returns the check value; lReference receives the reference value.</summary>
    Public Function verifyGARDENIALicense(ByVal strLicenseFile As String, ByVal strFeature As String, ByRef lReference As Long) As Long
        Return Refuse(strLicenseFile, lReference)
    End Function

    Public Function verifyOKELicense(ByVal strLicenseFile As String, ByVal strFeature As String, ByRef lReference As Long) As Long
        Return Refuse(strLicenseFile, lReference)
    End Function

    Public Function verifyOKEParaflexLicense(ByVal strLicenseFile As String, ByVal iLevel As Integer, ByRef lReference As Long) As Long
        Return Refuse(strLicenseFile, lReference)
    End Function

    ''' <summary>True when the file licenses ProductToVerify; never here.</summary>
    Public Function GetProductLicensed(ByVal strLicenseFile As String) As Boolean
        Refuse(strLicenseFile, 0)
        m_strProductID = ""
        m_dtEndSupport = Date.MinValue
        Return False
    End Function

    ''' <summary>Shows what is known about the licence file.</summary>
    Public Sub showInformations(ByVal strLicenseFile As String, ByVal strTitle As String, ByVal strVersion As String)
        Dim strState As String
        If File.Exists(strLicenseFile) Then
            strState = "The licence file is not valid."
        Else
            strState = "No licence file found."
        End If
        System.Windows.Forms.MessageBox.Show(strTitle & " " & strVersion & vbNewLine & vbNewLine & _
            strLicenseFile & vbNewLine & strState, strTitle, _
            System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
    End Sub

    ' -1 with a reference of 0: no licence file is ever accepted.
    Private Function Refuse(ByVal strLicenseFile As String, ByRef lReference As Long) As Long
        lReference = 0
        If Not SilentMode Then
            System.Diagnostics.Trace.WriteLine("Licence refused: " & strLicenseFile)
        End If
        Return -1
    End Function

End Class
