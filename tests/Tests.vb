Imports System.Drawing
Imports System.Reflection
Imports UserDefault
Imports UserDefault.USER
Imports Xunit

Public Class Tests
    <Fact> Sub ViewPortOeffnenUndSchliessen()
        Dim U As New cUserDefault : U.ShowViewPort()
        Assert.True(U.GetPictureBox.Width > 0 AndAlso U.GetPictureBox.Height > 0)
        Assert.False(U.CheckViewPort)
        ' Closing a form opened with Show disposes it, which CheckViewPort then reports as True.
        U.GetPictureBox.FindForm().Close()
        Assert.True(U.CheckViewPort)
        U.DeleteViewPort()
    End Sub

    <Fact> Sub FrameMitText()
        Dim U As New cUserDefault : U.MYFASTVGAANIMATION.Aktiviere(120, 30)
        ' Hell counts pixels whose red channel is 255; the integer division makes every darker
        ' value count as 0.
        Dim Bmp As New Bitmap(120, 30), Uhr = Stopwatch.StartNew(), Hell = 0
        With U.MYFASTVGAANIMATION.MYFASTVGA : .StartSynchronisation()
            .TextAusgabe(0, 5, "Default Test", TRUE, FALSE)
            .EndeSynchronisation(Graphics.FromImage(Bmp), 40)
        End With
        Assert.True(Uhr.ElapsedMilliseconds >= 39)
        ' 3600 is 120 times 30: i Mod 120 gives the column and i \ 120 the row, so each pixel is
        ' visited once.
        For i = 0 To 3599 : Hell += Bmp.GetPixel(i Mod 120, i \ 120).R \ 255 : Next
        Assert.True(Hell > 20)
    End Sub

    <Fact> Sub ObjekteAusDerMap()
        Dim U As New cUserDefault, A = U.MYFASTVGAANIMATION, Bmp As New Bitmap(640, 480), Blanko = 0
        Dim T = Type.GetType("MyMain, App"), F = BindingFlags.NonPublic Or BindingFlags.Static
        A.Aktiviere(640, 480) : T.GetField("MYUSER", F).SetValue(Nothing, U)
        ' Objects are set up and moved by the program's own private static methods, reached by
        ' reflection after MYUSER is pointed at this view port.
        T.GetMethod("CogInitAll", F).Invoke(Nothing, {FALSE})
        With A.MYFASTVGA : .StartSynchronisation()
            T.GetMethod("CogMoveAll", F).Invoke(Nothing, {FALSE})
            ' A wait of 0 lets the frame be copied onto the bitmap without sleeping.
            .EndeSynchronisation(Graphics.FromImage(Bmp), 0)
            For i = 0 To 240
                ' Each map entry of Typ 1 must leave a lit pixel at its X,Y, and every other Typ
                ' none.
                Assert.Equal(.GetMapAmal(i) = 1, Bmp.GetPixel(.GetMapAmalX(i), .GetMapAmalY(i)).R > 0)
                If A.LeseIdee(i) = "Blanko" Then Blanko += 1
            Next
            Assert.Equal(4, Blanko) : Assert.Equal(2, .GetMapAmal(3))
        End With
    End Sub

    <Fact> Sub CollisionMoveUndAnimation()
        Dim A As New cFastVGAAnimation, S = A.ObjektReservieren(), O = A.ObjektReservieren()
        A.Aktiviere(64, 64) : A.SetzeExist(TRUE, S) : A.SetzeExist(TRUE, O)
        A.SetzeObjekt(0, 0, 10, 0, 0, 32, 32, S) : A.SetzeObjekt(40, 0, 0, 0, 0, 32, 32, O)
        Assert.False(A.LeseObjektCollision(S, O))
        A.MoveObjekt(S) : Assert.True(A.LeseObjektCollision(S, O))
        A.SetzeExist(FALSE, O) : Assert.False(A.LeseObjektCollision(S, O))
        ' The object table is private, so its Bild values are read through reflection.
        Dim Feld = GetType(cFastVGAAnimation).GetField("Objekt", BindingFlags.NonPublic Or BindingFlags.Instance)
        For Each W In {TRUE, FALSE}
            ' Each pass starts again from picture 1 with the counter at 0, so the second pass does
            ' not depend on the first.
            Dim Bilder = "" : A.SetzeAnimation(1, 2, 2, W, S)
            For i = 1 To 6
                A.Animation(S, FALSE, FALSE) : Bilder &= Feld.GetValue(A)(S).Bild
            Next
            Assert.Equal(If(W, "122112", "122222"), Bilder)
        Next
    End Sub
End Class
