' Holds a description string and tests, ignoring case, whether a name equals it once every "ITEM"
' is removed.
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports BLL
Imports System.Math
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography

Partial Public Class frmPrincipal
    Inherits System.Windows.Forms.Form

    Friend NotInheritable Class DescriptionHolder
        Public Description As String

        Friend Function MatchesName(value As String) As Boolean
            ' For example, "item5" becomes "ITEM5", then "5", which matches a Description of "5".
            ' If value or Description is Nothing, this throws instead of returning False.
            Return Replace(value.ToUpper(), "ITEM", "").ToUpper() = Description.ToUpper()
        End Function
    End Class

End Class
