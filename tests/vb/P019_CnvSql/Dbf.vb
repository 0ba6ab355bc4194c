' Writes a dBASE III table byte by byte so the tests can lay down legacy input files before
' running the converter. The field specs are split once and reused for the header, the field
' descriptors and the fixed-width records, which keeps all three consistent.
Imports System.IO
Imports System.Text

Namespace P019

    ''' <summary>Writes a small dBASE III table (character and numeric fields) as the legacy store keeps them.</summary>
    Friend NotInheritable Class Dbf

        ''' <summary>aCampos: "NAME,C,10" or "NAME,N,6,2"; each row holds one value per field.</summary>
        Public Shared Sub Grava(ByVal sArquivo As String, ByVal aCampos() As String, ByVal ParamArray aLinhas()() As String)
            Dim oLatin As Encoding = Encoding.GetEncoding(28591)
            Dim aDef = aCampos.Select(Function(s) s.Split(","c)).ToArray
            ' The record width is one flag byte plus every field width. For widths 7, 1, 50, 2 and
            ' 10 that gives 71.
            Dim iReg As Integer = 1 + aDef.Sum(Function(d) CInt(d(2)))
            Using oArq As New BinaryWriter(File.Create(sArquivo))
                oArq.Write(New Byte() {3, 124, 1, 1})
                oArq.Write(aLinhas.Length)
                ' The header length is 32 fixed bytes, 32 bytes per field and one terminator byte,
                ' so five fields give 193.
                oArq.Write(CShort(32 + 32 * aDef.Length + 1))
                oArq.Write(CShort(iReg))
                oArq.Write(New Byte(19) {})
                For Each d In aDef
                    ' The name takes 11 zero-filled bytes, and a longer name makes CopyTo throw.
                    Dim aNome(10) As Byte
                    oLatin.GetBytes(d(0)).CopyTo(aNome, 0)
                    oArq.Write(aNome)
                    oArq.Write(CByte(AscW(d(1))))
                    oArq.Write(New Byte(3) {})
                    oArq.Write(CByte(CInt(d(2))))
                    oArq.Write(CByte(If(d.Length > 3, CInt(d(3)), 0)))
                    oArq.Write(New Byte(13) {})
                Next
                oArq.Write(CByte(&HD))
                For Each aLinha In aLinhas
                    oArq.Write(CByte(AscW(" "c)))
                    For i As Integer = 0 To aDef.Length - 1
                        Dim iTam As Integer = CInt(aDef(i)(2))
                        ' Numbers are aligned right and text left, then Substring cuts the value
                        ' to the field width. For example, "8.1" in an N,12 field becomes nine
                        ' spaces followed by 8.1.
                        Dim sValor As String = If(aDef(i)(1) = "N", aLinha(i).PadLeft(iTam), aLinha(i).PadRight(iTam))
                        oArq.Write(oLatin.GetBytes(sValor.Substring(0, iTam)))
                    Next
                Next
                oArq.Write(CByte(&H1A))
            End Using
        End Sub

    End Class

End Namespace
