Imports PdfSharp.Fonts

''' <summary>
''' Fontes do PdfSharp onde não há dados de fonte do GDI (Mono): toda família (Verdana e as
''' demais que o programa usa) sai da DejaVu Sans do pacote fonts-dejavu-core.
''' </summary>
Public Class ResolvedorFontes
    Implements IFontResolver

    Private Const PASTA As String = "/usr/share/fonts/truetype/dejavu/"

    ''' <summary>
    ''' Chamado uma vez no início; só age no Mono, onde o PdfSharp não acha as fontes do GDI.
    ''' </summary>
    Public Shared Sub Instalar()
        If Type.GetType("Mono.Runtime") IsNot Nothing AndAlso GlobalFontSettings.FontResolver Is Nothing Then
            GlobalFontSettings.FontResolver = New ResolvedorFontes
        End If
    End Sub

    Public Function ResolveTypeface(familyName As String, isBold As Boolean, isItalic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
        Return New FontResolverInfo(If(isBold, "DejaVuSans-Bold", "DejaVuSans"), False, isItalic)
    End Function

    Public Function GetFont(faceName As String) As Byte() Implements IFontResolver.GetFont
        Return IO.File.ReadAllBytes(PASTA & faceName & ".ttf")
    End Function
End Class
