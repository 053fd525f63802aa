Namespace UserDefault
    ' The object table: slots 0 to ObjekteMaximal, each moved, collided and drawn into the frame.
    Public Class cFastVGAAnimation
        ''' <summary>
        ''' Highest slot index; it must stay declared above Objekt, because instance field
        ''' initializers run in order and Objekt is sized from it, giving 241 slots, 0 to 240.
        ''' </summary>
        Public ReadOnly ObjekteMaximal As Integer = 240
        ''' <summary>
        ''' Frame shared by every object's drawing; it is Nothing until Aktiviere and again after
        ''' DeAktiviere, so Animation may only run in between.
        ''' </summary>
        Public MYFASTVGA As cFastVGA

        Private Structure tObjekt
            Dim Reserviert, Enabled, Visibled, Exist, Steuerrung, Wiederholen As Boolean
            Dim Idee, Info As String
            ''' <summary>
            ''' X and Y are the top-left corner, SpeedX and SpeedY the pixels added per MoveObjekt
            ''' call, Breite and Hoehe the size used for both collision and outline, and Bild the
            ''' current picture number.
            ''' </summary>
            Dim X, Y, SpeedX, SpeedY, Bild, Breite, Hoehe, BackupX, BackupY As Integer
            ''' <summary>
            ''' Zaehler counts Animation calls since the last picture step and goes back to 0 each
            ''' time it reaches Tempo.
            ''' </summary>
            Dim StartBild, EndBild, Tempo, Zaehler As Integer
        End Structure
        Private Objekt(ObjekteMaximal) As tObjekt

        Public Sub Aktiviere(ByVal Breite As Integer, ByVal Hoehe As Integer)
            MYFASTVGA = New cFastVGA(Breite, Hoehe)
        End Sub

        Public Sub DeAktiviere()
            MYFASTVGA.G.Dispose() : MYFASTVGA.Bild.Dispose() : MYFASTVGA = Nothing
        End Sub

        ''' <summary>
        ''' Returns the lowest slot not yet reserved and marks it reserved; on a fresh table the
        ''' first two calls give 0 and 1, and nothing in this class clears Reserviert again.
        ''' </summary>
        Public Function ObjektReservieren() As Integer
            For ObjektReservieren = 0 To ObjekteMaximal
                If Not Objekt(ObjektReservieren).Reserviert Then Exit For
            Next
            Objekt(ObjektReservieren).Reserviert = TRUE
        End Function

        Public Sub SetzeIdee(ByVal Idee As String, ByVal Self As Integer)
            Objekt(Self).Idee = Idee
        End Sub
        Public Function LeseIdee(ByVal Self As Integer) As String
            ' Appending an empty string turns an unset Idee (Nothing) into an empty string, so
            ' callers can compare it without a null check.
            Return Objekt(Self).Idee & ""
        End Function
        Public Sub SetzeInfo(ByVal Info As String, ByVal Self As Integer)
            Objekt(Self).Info = Info
        End Sub
        Public Sub SetzeEnabled(ByVal Wert As Boolean, ByVal Self As Integer)
            Objekt(Self).Enabled = Wert
        End Sub
        Public Function LeseEnabled(ByVal Self As Integer) As Boolean
            Return Objekt(Self).Enabled
        End Function
        Public Sub SetzeVisibled(ByVal Wert As Boolean, ByVal Self As Integer)
            Objekt(Self).Visibled = Wert
        End Sub
        Public Function LeseVisibled(ByVal Self As Integer) As Boolean
            Return Objekt(Self).Visibled
        End Function
        Public Sub SetzeExist(ByVal Wert As Boolean, ByVal Self As Integer)
            Objekt(Self).Exist = Wert
        End Sub
        Public Function LeseExist(ByVal Self As Integer) As Boolean
            Return Objekt(Self).Exist
        End Function
        Public Sub SetzeSteuerrung(ByVal Wert As Boolean, ByVal Self As Integer)
            Objekt(Self).Steuerrung = Wert
        End Sub
        Public Function LeseSteuerrung(ByVal Self As Integer) As Boolean
            Return Objekt(Self).Steuerrung
        End Function

        Public Sub SetzeObjekt(ByVal X As Integer, ByVal Y As Integer, ByVal SpeedX As Integer, ByVal SpeedY As Integer, _
        ByVal Bild As Integer, ByVal Breite As Integer, ByVal Hoehe As Integer, ByVal Self As Integer)
            With Objekt(Self)
                .X = X : .Y = Y : .SpeedX = SpeedX : .SpeedY = SpeedY
                .Bild = Bild : .Breite = Breite : .Hoehe = Hoehe
            End With
        End Sub

        ' One step every Tempo frames; Tempo 0 keeps the picture.
        Public Sub SetzeAnimation(ByVal StartBild As Integer, ByVal EndBild As Integer, ByVal Tempo As Integer, _
        ByVal Wiederholen As Boolean, ByVal Self As Integer)
            With Objekt(Self)
                .StartBild = StartBild : .EndBild = EndBild : .Tempo = Tempo
                ' Restarts at StartBild with the counter at 0, so the first step comes after Tempo
                ' further Animation calls.
                .Wiederholen = Wiederholen : .Bild = StartBild : .Zaehler = 0
            End With
        End Sub

        Public Sub BackupPosition(ByVal Self As Integer)
            With Objekt(Self) : .BackupX = .X : .BackupY = .Y : End With
        End Sub

        Public Sub MoveObjekt(ByVal Self As Integer)
            With Objekt(Self) : .X += .SpeedX : .Y += .SpeedY : End With
        End Sub

        Private Function Rechteck(ByVal Self As Integer) As Rectangle
            With Objekt(Self) : Return New Rectangle(.X, .Y, .Breite, .Hoehe) : End With
        End Function

        Public Function LeseObjektCollision(ByVal Self As Integer, ByVal Other As Integer) As Boolean
            ' Both objects must exist, and IntersectsWith needs a real overlap, so rectangles that
            ' only touch edges do not collide; two 32-wide objects at X 0 and X 40 do not meet,
            ' but after a SpeedX of 10 the first spans 10 to 42 and overlaps.
            Return Objekt(Self).Exist AndAlso Objekt(Other).Exist AndAlso Rechteck(Self).IntersectsWith(Rechteck(Other))
        End Function

        ' Steps the animation, then draws the object's placeholder (no art exists) into the frame.
        Public Sub Animation(ByVal Self As Integer, ByVal DualPlayField As Boolean, ByVal Flag As Boolean)
            With Objekt(Self)
                ' With StartBild 1, EndBild 2 and Tempo 2, six calls give pictures 1, 2, 2, 1, 1,
                ' 2 when Wiederholen is set; otherwise they stay at 2 once it is reached.
                If .Tempo > 0 Then .Zaehler += 1
                If .Tempo > 0 AndAlso .Zaehler = .Tempo Then
                    .Zaehler = 0
                    If .Bild < .EndBild Then
                        .Bild += 1
                    ElseIf .Wiederholen Then
                        .Bild = .StartBild
                    End If
                End If
                ' One is taken from each size because DrawRectangle covers width plus one pixels,
                ' so the outline stays inside the Breite by Hoehe area.
                MYFASTVGA.G.DrawRectangle(Pens.White, .X, .Y, .Breite - 1, .Hoehe - 1)
            End With
        End Sub
    End Class
End Namespace
