' Stand-in for the maker's shared control library cntHaedPanel (sic): the header panel at the top of each
' form (screen title, origin, version, store, terminal and person).
Namespace cntHaedPanel

    ''' <summary>
    ''' Header panel. mcntHP_NAME: 0 title, 1 origin, 2 version, 3 "店舗番号:", 4 store, 5 "端末番号:",
    ''' 6 terminal, 7 "担当者:", 8 person code, 9 person name; mcntHP_Disp shows them on lblHP0..lblHP9.
    ''' </summary>
    Public Class cntHeadPanel
        Inherits UserControl

        Public mcntHP_NAME(9) As String

        Private mlblHP(9) As Label

        Public Sub New()
            Dim intI As Integer
            ' 位置 (x, y, 幅, 高さ): 名称は上段、店舗・端末・担当者は下段 (左下は処理区分ラベルの場所)
            Dim intPos(,) As Integer = {{8, 10, 640, 44}, {780, 8, 110, 20}, {890, 8, 116, 20},
                {284, 68, 86, 22}, {370, 68, 64, 22}, {444, 68, 86, 22}, {530, 68, 52, 22},
                {592, 68, 70, 22}, {662, 68, 70, 22}, {736, 68, 270, 22}}
            Me.Size = New Size(1012, 96)
            Me.BackColor = Color.FromArgb(200, 220, 255)
            For intI = 0 To 9
                mlblHP(intI) = New Label
                With mlblHP(intI)
                    .Name = "lblHP" & intI
                    .SetBounds(intPos(intI, 0), intPos(intI, 1), intPos(intI, 2), intPos(intI, 3))
                    .Font = New Font("MS UI Gothic", If(intI = 0, 20.25!, 12.0!), FontStyle.Bold)
                    .TextAlign = If(intI = 3 OrElse intI = 5 OrElse intI = 7, ContentAlignment.MiddleRight, ContentAlignment.MiddleLeft)
                End With
                Me.Controls.Add(mlblHP(intI))
            Next
            mcntHP_Init()
        End Sub

        ''' <summary>Clears every name.</summary>
        Public Sub mcntHP_Init()
            Dim intI As Integer
            For intI = 0 To 9
                mcntHP_NAME(intI) = ""
            Next
            mcntHP_Disp()
        End Sub

        ''' <summary>Shows mcntHP_NAME on the labels.</summary>
        Public Sub mcntHP_Disp()
            Dim intI As Integer
            For intI = 0 To 9
                mlblHP(intI).Text = mcntHP_NAME(intI)
            Next
        End Sub
    End Class

End Namespace
