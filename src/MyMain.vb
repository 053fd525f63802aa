' Runs a small game loop on the cUserDefault library. Main creates the library object, then
' SpielInit opens the view port, starts the animation layer and resets lives, score and level.
' LevelInit repeats the current level until the view port reports a stop, then tears everything
' down. A level turns map entries into numbered animation objects, and each frame dispatches every
' enabled object by its Idee string to a Cog handler, which moves, collides and draws it between
' frame synchronisation calls.
Imports System.Console

Imports UserDefault
Imports UserDefault.USER
Imports UserDefault.PLAYER
Imports UserDefault.JOYSTICK
Imports UserDefault.KEYBOARD
Imports UserDefault.WAVE

Module MyMain
    ''' <summary>
    ''' Set in Main; every routine reaches the view port and animation layer through it, so none may
    ''' run earlier.
    ''' </summary>
    Private MYUSER As cUserDefault

    Private Leben As Integer
    Private Punkte As Integer
    Private Level As Byte
    Private LevelEnd As Boolean

    Private Sub SpielInit()
        MYUSER.ShowViewPort()
        ' The animation layer takes the picture box size, so the view port is shown first.
        MYUSER.MYFASTVGAANIMATION.Aktiviere(MYUSER.GetPictureBox.Width, MYUSER.GetPictureBox.Height)
        Leben = 3 : Punkte = 0
        ' LevelInit blocks until the view port stops the game and calls SpielDeInit itself, so
        ' SpielInit returns only after teardown.
        Level = 0 : LevelInit()
    End Sub

    Private Sub SpielDeInit()
        MYUSER.MYFASTVGAANIMATION.DeAktiviere()
        MYUSER.DeleteViewPort()
        Beep()
    End Sub

    Private Sub LevelInit()
        Dim Stop_ As Boolean
        Do
            Select Case Level
                Case 0 : TestLevel()
                Case 1 :
            End Select
            ' DoEvents keeps the window responsive; a True from CheckViewPort ends the loop.
            MYUSER.DoEvents() : Stop_ = MYUSER.CheckViewPort
        Loop Until Stop_ : SpielDeInit()
    End Sub

    Private Sub TestLevel()
        Dim ok As Boolean
        Dim DualPlayField As Boolean = FALSE 'Gibt es ein zweites Spielfeld ?
        ' Only reset here; the frame loop also ends once this is True.
        LevelEnd = FALSE
        CogInitAll(DualPlayField)
        Do
            With MYUSER.MYFASTVGAANIMATION.MYFASTVGA : .StartSynchronisation()
                CogMoveAll(DualPlayField)
                .TextAusgabe(0, 5, "Default Test", TRUE, FALSE)
                ' Finishes the frame by drawing to the picture graphics; 40 is passed to the
                ' library as is.
                .EndeSynchronisation(MYUSER.GetPictureG, 40)
            End With : ok = MYUSER.CheckViewPort : Loop Until ok Or LevelEnd
    End Sub

    Private Sub CogInitAll(ByVal DualPlayField As Boolean)
        Dim [Default] As Integer  'Standart Map
        Dim Self, Typ As Integer
        Dim X, Y As Integer
        ' Reads map entries 0 through 240, 241 in all; only type 1 creates an object, a Blanko at
        ' that entry's X and Y.
        For Self = 0 To 240
            Typ = MYUSER.MYFASTVGAANIMATION.MYFASTVGA.GetMapAmal(Self)
            X = MYUSER.MYFASTVGAANIMATION.MYFASTVGA.GetMapAmalX(Self)
            Y = MYUSER.MYFASTVGAANIMATION.MYFASTVGA.GetMapAmalY(Self)
            Select Case Typ
                ' The slot index is kept only until the next type 1 entry overwrites it.
                Case 1 : [Default] = CogInitBlanko(X, Y, "Blanko", "")
            End Select
        Next
    End Sub

    Private Sub CogMoveAll(ByVal DualPlayField As Boolean)
        Dim Self As Integer
        Dim Idee As String
        ' The bound is inclusive, so slot ObjekteMaximal is visited too; slots with empty Idee or
        ' disabled are skipped.
        For Self = 0 To MYUSER.MYFASTVGAANIMATION.ObjekteMaximal
            If MYUSER.MYFASTVGAANIMATION.LeseIdee(Self) <> "" AndAlso _
             (MYUSER.MYFASTVGAANIMATION.LeseEnabled(Self) = TRUE) Then
                Idee = MYUSER.MYFASTVGAANIMATION.LeseIdee(Self)
                Select Case Idee
                    Case "Blanko" : CogPlayBlanko(Self, DualPlayField)
                    Case "" :
                End Select
            End If
        Next
    End Sub

    Private Sub CogCollisionAuswahlBlanko(ByVal Self As Integer, ByVal Other As Integer, ByVal DualPlayField As Boolean)
        Dim Idee As String : Idee = MYUSER.MYFASTVGAANIMATION.LeseIdee(Other)
        Select Case Idee
            ' The touched object's Idee picks the reaction; no branch acts yet.
            Case "" :
            Case Else :
        End Select
    End Sub

    Private Sub CogCollisionBlanko(ByVal Self As Integer, ByVal DualPlayField As Boolean)
        Dim Other As Integer
        For Other = 0 To MYUSER.MYFASTVGAANIMATION.ObjekteMaximal
            ' Each enabled object other than Self is tested, so two colliding Blanko objects with
            ' Exist set are handled from both sides.
            If Other <> Self AndAlso MYUSER.MYFASTVGAANIMATION.LeseEnabled(Other) AndAlso _
            MYUSER.MYFASTVGAANIMATION.LeseObjektCollision(Self, Other) Then
                CogCollisionAuswahlBlanko(Self, Other, DualPlayField)
            End If : Next
    End Sub

    Private Sub CogMoveBlanko(ByVal Self As Integer, ByVal DualPlayField As Boolean)
        MYUSER.MYFASTVGAANIMATION.MoveObjekt(Self)
    End Sub

    Private Function CogInitBlanko(ByVal X As Integer, ByVal Y As Integer, _
    ByVal Idee As String, ByVal Info As String) As Integer
        ' The reserved slot index is used by every following Setze call and returned.
        Dim Self As Integer : Self = MYUSER.MYFASTVGAANIMATION.ObjektReservieren()
        MYUSER.MYFASTVGAANIMATION.SetzeIdee(Idee, Self)
        MYUSER.MYFASTVGAANIMATION.SetzeInfo(Info, Self)
        MYUSER.MYFASTVGAANIMATION.SetzeEnabled(TRUE, Self)       'Aktivtaet
        MYUSER.MYFASTVGAANIMATION.SetzeVisibled(TRUE, Self)      'Sichtbarkeit
        MYUSER.MYFASTVGAANIMATION.SetzeExist(TRUE, Self)         'Collision
        MYUSER.MYFASTVGAANIMATION.SetzeSteuerrung(TRUE, Self)
        MYUSER.MYFASTVGAANIMATION.SetzeObjekt(X, Y, 0, 0, 0, 32, 32, Self)
        MYUSER.MYFASTVGAANIMATION.SetzeAnimation(0, 0, 0, FALSE, Self)
        ' Saves the position just set, so it must follow SetzeObjekt.
        MYUSER.MYFASTVGAANIMATION.BackupPosition(Self)
        CogInitBlanko = Self
    End Function

    Private Sub CogPlayBlanko(ByVal Self As Integer, ByVal DualPlayField As Boolean)
        If MYUSER.MYFASTVGAANIMATION.LeseEnabled(Self) = FALSE Then Exit Sub
        ' Per frame the order is move, collide, draw, so collision and drawing see this frame's
        ' new position; each step has its own flag.
        If MYUSER.MYFASTVGAANIMATION.LeseSteuerrung(Self) Then CogMoveBlanko(Self, DualPlayField)
        If MYUSER.MYFASTVGAANIMATION.LeseExist(Self) Then CogCollisionBlanko(Self, DualPlayField)
        If MYUSER.MYFASTVGAANIMATION.LeseVisibled(Self) Then _
        MYUSER.MYFASTVGAANIMATION.Animation(Self, DualPlayField, FALSE)
    End Sub

    'USER Program Main Application
    Private Sub USERMAIN()
        Call SpielInit()
    End Sub

    'Main Kernel of Program
    <STAThread()> Sub Main()
        WriteLine(" ")
        WriteLine(" *************************************")
        WriteLine(" * MK-DOS (C) BY MAX MUSTERMANN 2006 *")
        WriteLine(" *************************************")
        WriteLine(" ")
        WriteLine(" ")
        WriteLine(" MK-DOS > Programm is running ...")
        WriteLine(" ")
        WriteLine(" MK-DOS > Init Liberray for Programm ...")
        MYUSER = New cUserDefault
        WriteLine(" MK-DOS > Prozess the Programm ...")
        USERMAIN()
        WriteLine(" ")
        WriteLine(" MK-DOS > Programm is terminated ... ")
        WriteLine(" ")
        End
    End Sub
End Module
