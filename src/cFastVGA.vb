Namespace UserDefault
    ' The frame: an off-screen picture that is drawn onto the window once it is finished,
    ' and the level map that the program ships beside App.exe (Map.txt: Typ X Y a line).
    Public Class cFastVGA
        Friend Bild As Bitmap
        Friend G As Graphics
        Private Start As Integer
        Private Map(240, 2) As Integer
        Private Schrift As New Font(FontFamily.GenericMonospace, 10)

        Public Sub New(ByVal Breite As Integer, ByVal Hoehe As Integer)
            Bild = New Bitmap(Breite, Hoehe) : G = Graphics.FromImage(Bild)
            Dim Zeilen() As String = IO.File.ReadAllLines(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Map.txt"))
            For Self As Integer = 0 To Math.Min(Zeilen.Length, 241) - 1
                Dim Werte() As String = Zeilen(Self).Split(" "c)
                For i As Integer = 0 To 2 : Map(Self, i) = CInt(Werte(i)) : Next
            Next
        End Sub

        Public Sub StartSynchronisation()
            G.Clear(Color.Black) : Start = Environment.TickCount
        End Sub

        Public Sub TextAusgabe(ByVal X As Integer, ByVal Y As Integer, ByVal Text As String, _
        ByVal Flag1 As Boolean, ByVal Flag2 As Boolean)
            G.DrawString(Text, Schrift, Brushes.White, X, Y)
        End Sub

        ' Shows the frame on Ziel, then waits until it has lasted Millisekunden.
        Public Sub EndeSynchronisation(ByVal Ziel As Graphics, ByVal Millisekunden As Integer)
            Ziel.DrawImageUnscaled(Bild, 0, 0)
            Dim Rest As Integer = Millisekunden - (Environment.TickCount - Start)
            If Rest > 0 Then Threading.Thread.Sleep(Rest)
        End Sub

        Public Function GetMapAmal(ByVal Self As Integer) As Integer
            Return Map(Self, 0)
        End Function

        Public Function GetMapAmalX(ByVal Self As Integer) As Integer
            Return Map(Self, 1)
        End Function

        Public Function GetMapAmalY(ByVal Self As Integer) As Integer
            Return Map(Self, 2)
        End Function
    End Class
End Namespace
