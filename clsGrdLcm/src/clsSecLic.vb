''' <summary>
''' The shape of the licence register's multisearch reply, as btnValid of frmLicChk reads it.
''' </summary>
Public Class clsSecLic
    Public Class rootLic
        Public licencedetails As List(Of mainLic)
        ''' <summary>Asked numbers that the register doesn't hold, comma-separated.</summary>
        Public invalidlicencenumbers As String
    End Class

    Public Class mainLic
        Public licenseename, licencenumber, enddate, currentstatus As String
    End Class
End Class
