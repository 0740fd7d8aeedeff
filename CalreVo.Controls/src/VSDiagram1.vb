''' <summary>Diagramme 1.</summary>
''' <remarks>Contrôle qui permet de gérer un diagramme du type :
'''    1: [boîte]
'''        ou
'''       [boîte] [boîte] [boîte] ...
'''           |       |       |
'''          [boîte] [boîte] [boîte] ...
'''        ou
'''       [boîte] [boîte] [boîte] ...
'''           |       |       |
'''           |      [boîte]  |
'''           |       |       |
'''          [boîte] [boîte] [boîte] ...
'''    2: il y a un troisième niveau (niveau du milieu) 
'''       qui est fusionné à tous les autres.</remarks>
Public Class VSDiagram1

    ''' <summary>
    ''' The defaults are applied after InitializeComponent, so any value InitializeComponent gives
    ''' these fields is replaced by the ones below.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' Cet appel est requis par le Concepteur Windows Forms.
        InitializeComponent()

        ' Initialisation des valeurs par défaut.
        rf_InitDefaults()

    End Sub

    ' Valeurs par défaut.
    Private Sub rf_InitDefaults()
        ' The control paints itself: every pixel comes from OnPaint, and double buffering draws
        ' each frame off-screen first, so the layout and the drawing done in the same pass show up
        ' at once.
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer, True)
        ' Three levels means top boxes on level 0, the central box on level 1 and bottom boxes on
        ' level 2. The read-only NbLevels property gives no way to change this, but AlignBoxes and
        ' the Add methods also handle 2 levels, with the central box then on level 0.
        DX_NbLevels = 3
        FX_CentralBoxLines = 3
        FX_BoxLines = 3
        FX_Box_Width = 150
        FX_BoxSpacing = 30
        FX_LevelSpacing = 50
        FX_StackSpacing = 2
        FX_VerticalMargin = 50
        FX_HorizontalMargin = 50
        FX_Box_TextAlignment = StringAlignment.Near
        FX_Box_BackColor = Color.White
        FX_Box_BorderColor = Color.Black
        FX_LinkColor = Color.Black
        FX_LinkLabelForeColor_ = Color.Black
        FX_LinkLabel_BackColor = Color.White
        FX_LinkLabel_BorderColor = Color.White
        FX_LinkLabel_Visible = True
        FX_LinkLabel_Width = 30
        FX_LinkLabel_Height = 18
        FX_LinkLabel_OnArrow = False
        DX_Link_Selectable = True
        ' With ArrowHeight 0, links end right at the box edges. A positive value is added to each
        ' gap between levels and moves every link bend that much farther from its box.
        DX_ArrowHeight = 0
        DX_ImageList = Nothing
        DX_HasStack = False
        ' Draw_Painted is the layout-is-current flag. While it is false, the next OnPaint or Print
        ' runs AlignBoxes first. Adding a box or link and setting a layout property both clear it.
        Draw_Painted = False
        ' -1 means there is no central box yet. AddCentralBox accepts a box only in this state,
        ' and every AddTop/AddBottom link wrapper returns Nothing until a central box is set.
        FX_Id_Box_CentralBox = -1
        ' Together with the empty header arrays below, -1 means that no relation stacks its boxes
        ' until SetMaxRelation is called; top and bottom boxes with any relation 0 or above are
        ' added as ordinary boxes.
        FX_Max_Id_Relation = -1
        FX_Top_StackHeaders = New Integer() {}
        FX_Bottom_StackHeaders = New Integer() {}
    End Sub

    ''' <summary>
    ''' Adds a box stacked onto an existing header box of the same level and relation. Both keys
    ''' share the level and the relation and differ only by box id, so the header must already be in
    ''' mc_Boxes under "level-relation-header". Returns Nothing on a duplicate stacked key or a
    ''' missing header. Otherwise it increments the header's stack count, which AlignBoxes uses to
    ''' reserve room for the pile.
    ''' </summary>
    Private Function f_AddStackBox(ByVal p_Level As Integer, ByVal p_Id_Relation As Integer, ByVal p_Id_Box As Integer, ByVal p_Id_Box_StackHeader As Integer) As VSDiagramBox
        ' Variables locales 
        Dim v_B As VSDiagramBox

        ' Traitement 
        Dim v_Key As String = f_KeyFromInt(p_Level, p_Id_Relation, p_Id_Box)
        ' Adding the same box to the same relation twice is refused instead of stacking it a
        ' second time.
        If mc_StackBoxes.ContainsKey(v_Key) Then
            Return Nothing
        End If
        Dim v_KeyFather As String = f_KeyFromInt(p_Level, p_Id_Relation, p_Id_Box_StackHeader)
        If Not mc_Boxes.ContainsKey(v_KeyFather) Then
            Return Nothing
        End If
        v_B = New VSDiagramBox(Me, v_Key, p_Level, p_Id_Box)
        With v_B
            .Id_Box_StackHeader = p_Id_Box_StackHeader
            .Font = Me.Font
            .Width = FX_Box_Width
            .ForeColor = Me.ForeColor
            .BackColor = FX_Box_BackColor
            .ContainerBackColor = Me.BackColor
            .BorderColor = FX_Box_BorderColor
            .TextLines = FX_BoxLines
            .TextAlignment = FX_Box_TextAlignment
            mc_StackBoxes.Add(v_Key, v_B)
            ' AlignBoxes reads the stack depth from this counter. Each stacked box must add
            ' exactly one to its header, or the level gets the wrong height.
            CType(mc_Boxes(v_KeyFather), VSDiagramBox).IncBoxesStack()
            ' StackExists reports this flag; only Clear sets it back to false.
            DX_HasStack = True
            Draw_Painted = False
        End With

        Return v_B
    End Function

    ' Repositionne les boites 
    Private Sub AlignBoxes()
        ' Variables locales 
        Dim v_B As VSDiagramBox
        ' Lays out the whole diagram in one pass. It computes the box height of each level, sizes
        ' the control and centres it in its parent, and gives every box and stacked box a
        ' rectangle. It also gives each box the symmetry rank and link-break height that
        ' AlignLink_2Levels or AlignLink_3Levels then turn into link anchors and bends. It resets
        ' each box's anchor cursors, so link anchors are valid only when computed right after this
        ' method.
        Dim v_BS As VSDiagramBox

        ' Traitement 
        Dim v_Enum_Boxes As IDictionaryEnumerator = mc_Boxes.GetEnumerator()
        Dim v_Enum_StackBoxes As IDictionaryEnumerator = mc_StackBoxes.GetEnumerator()
        ' The heights are recomputed from the current Font each time. The array is reallocated on
        ' each run, so an array obtained earlier through BoxHeight no longer changes.
        ReDim FX_BoxHeights(DX_NbLevels - 1)
        ' Calcul du nombre maximal de boites par niveau.
        Dim v_MaxBoxes As Integer = 0
        ' With two levels the central box is on level 0; with three levels it is on level 1. Each
        ' box is lines × (font height + 2) + 3 pixels tall: 3 lines with a 13-pixel font give 3 ×
        ' 15 + 3 = 48.
        If DX_NbLevels = 2 Then
            FX_BoxHeights(0) = FX_CentralBoxLines * (Font.Height + 2) + 3
            FX_BoxHeights(1) = FX_BoxLines * (Font.Height + 2) + 3
        Else
            FX_BoxHeights(0) = FX_BoxLines * (Font.Height + 2) + 3
            FX_BoxHeights(1) = FX_CentralBoxLines * (Font.Height + 2) + 3
            FX_BoxHeights(2) = FX_BoxLines * (Font.Height + 2) + 3
        End If
        ' Calcul:
        '   1) du nombre maximal de boites sur toutes les lignes
        '   2) du nombre de boites par ligne
        '   3) du nombre maximal de boites empilées.
        Dim v_NbBoxesMax() As Integer
        ReDim v_NbBoxesMax(DX_NbLevels - 1)

        Dim v_Lignes_BS As Integer()
        ReDim v_Lignes_BS(DX_NbLevels - 1)
        Dim v_Symetry As Integer() ' Relatif à un niveau.
        ReDim v_Symetry(DX_NbLevels - 1)
        Dim v_LinkBreakHeight() As Integer
        ReDim v_LinkBreakHeight(DX_NbLevels - 1)
        Dim v_CenterToCenter() As Integer ' Relatif à un niveau.
        ReDim v_CenterToCenter(DX_NbLevels - 1)
        Dim v_IsColumnPair() As Boolean
        ReDim v_IsColumnPair(DX_NbLevels - 1)
        Dim v_Box_Y() As Integer ' Relatif à un niveau.
        ReDim v_Box_Y(DX_NbLevels - 1)
        Dim v_Box_X() As Integer ' Relatif à un niveau.
        ReDim v_Box_X(DX_NbLevels - 1)

        ' Raz
        For i1 As Integer = 0 To DX_NbLevels - 1
            v_NbBoxesMax(i1) = 0
            v_Lignes_BS(i1) = 0
            v_Symetry(i1) = 0
            v_LinkBreakHeight(i1) = 0
            v_CenterToCenter(i1) = 0
            v_IsColumnPair(i1) = False
            v_Box_Y(i1) = 0
            v_Box_X(i1) = 0
        Next

        ' Calcul 
        Dim v_BoxesHeight As Integer = 0

        ' First pass: counts the main boxes of each level and keeps the deepest stack under any
        ' header of that level. Stacked boxes live in mc_StackBoxes and are not counted as boxes
        ' of a level.
        Do While v_Enum_Boxes.MoveNext()
            v_B = CType(v_Enum_Boxes.Value, VSDiagramBox)
            v_NbBoxesMax(v_B.Level) += 1

            If v_B.NbBoxesStack > v_Lignes_BS(v_B.Level) Then
                v_Lignes_BS(v_B.Level) = v_B.NbBoxesStack
            End If
        Loop

        For i = 0 To DX_NbLevels - 1
            If v_NbBoxesMax(i) > v_MaxBoxes Then
                v_MaxBoxes = v_NbBoxesMax(i)
            End If
            ' "/" gives a fractional result and "\" a truncated one, so the two match only for
            ' even counts: 4 gives 2 = 2, while 5 gives 2.5 ≠ 2. A level with no boxes counts as
            ' even.
            If v_NbBoxesMax(i) / 2 = v_NbBoxesMax(i) \ 2 Then
                v_IsColumnPair(i) = True
            End If

            ' Each level takes one box height plus, for each box in its deepest stack, one more
            ' box height and StackSpacing. A stack of two 48-pixel boxes with spacing 2 gives 48 +
            ' (48 + 2) × 2 = 148.
            v_BoxesHeight = v_BoxesHeight + (FX_BoxHeights(i)) + ((FX_BoxHeights(i) + (FX_StackSpacing)) * v_Lignes_BS(i))
        Next


        ' Sizes the control itself by adding NbLevels − 1 gaps of LevelSpacing + ArrowHeight and
        ' both vertical margins. Three levels of 48 pixels, with no stacks and the default
        ' settings, give 144 + 2 × 50 + 100 = 344.
        Height = v_BoxesHeight + ((DX_NbLevels - 1) * (FX_LevelSpacing + DX_ArrowHeight)) + (2 * FX_VerticalMargin)

        ' With no boxes at all, the control is only the two horizontal margins wide.
        If v_MaxBoxes = 0 Then
            Width = 2 * FX_HorizontalMargin
        Else
            ' The fullest level sets the width. With the defaults and four boxes it is 4 × 150 + 3
            ' × 30 + 100 = 790.
            Width = (v_MaxBoxes * FX_Box_Width) + ((v_MaxBoxes - 1) * FX_BoxSpacing) + (2 * (FX_HorizontalMargin))
        End If

        ' Centres the control in its parent on each axis where it is smaller than the parent. On
        ' an axis where it is larger, it is pinned to 0.
        If Not Parent Is Nothing Then
            If Parent.Width > Width Then
                Left = (Parent.Width - Width) \ 2
            Else
                Left = 0
            End If
            If Parent.Height > Height Then
                Top = (Parent.Height - Height) \ 2
            Else
                Top = 0
            End If
        End If

        ' Calcul des coordonnées Y (hauteur des boites).
        Dim v_Ligne_Y As Integer = FX_VerticalMargin + ((FX_BoxHeights(0) + (FX_StackSpacing)) * v_Lignes_BS(0))
        For i2 As Integer = 0 To DX_NbLevels - 1
            ' The fullest level keeps BoxSpacing gaps and starts at HorizontalMargin. Every other
            ' level spreads its boxes with equal gaps across the whole width, edges included. With
            ' width 790 and two boxes the gap is (790 − 300) \ 3 = 163, so the boxes start at x
            ' 163 and x 476.
            If v_NbBoxesMax(i2) = v_MaxBoxes Then
                v_CenterToCenter(i2) = FX_BoxSpacing
                v_Box_X(i2) = FX_HorizontalMargin
            Else
                v_CenterToCenter(i2) = (Width - (v_NbBoxesMax(i2) * FX_Box_Width)) \ (v_NbBoxesMax(i2) + 1)
                v_Box_X(i2) = v_CenterToCenter(i2)
            End If
            v_Box_Y(i2) = v_Ligne_Y
            ' The leftmost box gets rank -(count \ 2), and the loop below steps the rank box by
            ' box. With an odd count the middle box gets 0: five boxes are ranked -2, -1, 0, 1, 2.
            v_Symetry(i2) = v_NbBoxesMax(i2) \ 2 * -1
            ' The break-height unit of a level is LevelSpacing split into count \ 2 + 1 steps.
            ' Five boxes with spacing 50 give 50 \ 3 = 16.
            v_LinkBreakHeight(i2) = FX_LevelSpacing \ (v_NbBoxesMax(i2) \ 2 + 1)
            ' The next level starts one box height plus LevelSpacing and ArrowHeight lower. Stacks
            ' are not added to this step; the public Add methods create them only on the first and
            ' last levels, where they grow away from the other rows.
            v_Ligne_Y = v_Ligne_Y + FX_BoxHeights(i2) + FX_LevelSpacing + DX_ArrowHeight
        Next

        ' Second pass, in the SortedList's key order, which decides the left-to-right placement.
        ' The keys compare as strings, so with relation 0, box 10 ("0-0-10") is placed before box
        ' 9 ("0-0-9").
        v_Enum_Boxes.Reset()
        Do While v_Enum_Boxes.MoveNext()
            v_B = CType(v_Enum_Boxes.Value, VSDiagramBox)
            ' Each box takes its level's next X position. The rectangle uses FX_Box_Width and the
            ' level height, not the width stored on the box when it was created.
            v_B.Rect = New Rectangle(v_Box_X(v_B.Level), v_Box_Y(v_B.Level), FX_Box_Width, FX_BoxHeights(v_B.Level))
            v_B.Symetry = v_Symetry(v_B.Level)
            ' The break offset grows with distance from the middle. With a unit of 16, ranks -2
            ' and 2 get 32, ranks -1 and 1 get 16 and rank 0 gets 0. Links from outer boxes
            ' therefore bend farther from the box, and the horizontal runs of one row lie at
            ' different heights.
            v_B.LinkBreakHeight = v_LinkBreakHeight(v_B.Level) * Math.Abs(v_Symetry(v_B.Level))
            ' Splits the box width into one more part than the box has links, so the anchors are
            ' evenly spaced: 150 pixels and two incoming links give anchors at 50 and 100. The
            ' cursors restart at the first slot on every layout, and the AlignLink methods advance
            ' them one spacing per link.
            v_B.AnchorSpacingIn = FX_Box_Width \ (v_B.NbLinksIn + 1)
            v_B.AnchorSpacingOut = FX_Box_Width \ (v_B.NbLinksOut + 1)
            v_B.LinkAnchorIn = v_B.AnchorSpacingIn
            v_B.LinkAnchorOut = v_B.AnchorSpacingOut

            ' Recherche de boites empilées.
            v_Enum_StackBoxes.Reset()
            Dim v_BoxStack_Y As Integer
            Dim v_StepStack As Integer

            ' Stacks on level 0 grow upward from the top edge of their header; stacks on every
            ' other level grow downward from the bottom edge. Consecutive stacked boxes are
            ' StackSpacing apart.
            If v_B.Level = 0 Then
                v_BoxStack_Y = v_B.Rect.Top - FX_BoxHeights(v_B.Level) - (FX_StackSpacing)
                v_StepStack = -(FX_BoxHeights(v_B.Level) + FX_StackSpacing)
            Else
                v_BoxStack_Y = v_B.Rect.Bottom + FX_StackSpacing
                v_StepStack = FX_BoxHeights(v_B.Level) + FX_StackSpacing
            End If

            Do While v_Enum_StackBoxes.MoveNext()
                v_BS = CType(v_Enum_StackBoxes.Value, VSDiagramBox)
                ' Stacked boxes are matched to their header by box id only. They share the
                ' header's X and are piled in mc_StackBoxes key order.
                If v_BS.Id_Box_StackHeader = v_B.Id_Box Then
                    v_BS.Rect = New Rectangle(v_Box_X(v_B.Level), v_BoxStack_Y, FX_Box_Width, FX_BoxHeights(v_B.Level))
                    v_BoxStack_Y = v_BoxStack_Y + v_StepStack
                End If
            Loop

            ' Moves right by one box width plus this level's gap, ready for the level's next box.
            v_Box_X(v_B.Level) = v_Box_X(v_B.Level) + FX_Box_Width + v_CenterToCenter(v_B.Level)
            ' With an even count there is no middle box, so rank -1 jumps straight to 1. Four
            ' boxes get -2, -1, 1, 2, and none of them gets the 0 that makes a link straight.
            If v_Symetry(v_B.Level) = -1 Then
                If v_IsColumnPair(v_B.Level) Then
                    v_Symetry(v_B.Level) = 1
                Else
                    v_Symetry(v_B.Level) = 0
                End If
            Else
                v_Symetry(v_B.Level) = v_Symetry(v_B.Level) + 1
            End If
        Loop

        ' Links need the rectangles, ranks and reset anchor cursors set above, so they are aligned
        ' last.
        If DX_NbLevels = 2 Then
            AlignLink_2Levels()
        Else
            AlignLink_3Levels()
        End If

        ' Marks the layout as current; OnPaint and Print skip AlignBoxes until an add or a layout
        ' setter clears the flag again.
        Draw_Painted = True
    End Sub


    ' Recherche et réorganise les points "anchor" des liens verticaux entre:
    '   - Niveau 0 -> niveau 1 pour v_NbLevels = 2.
    Private Sub AlignLink_2Levels()
        ' Variables locales 
        Dim v_Box1 As VSDiagramBox = Nothing
        ' Positions every link in mc_Links for a two-level diagram. Each link starts at the next
        ' free bottom slot of box 1 and ends at the next free top slot of box 2. Slots are handed
        ' out in mc_Links key order; links kept in mc_StackLinks get no anchors here.
        Dim v_Box2 As VSDiagramBox = Nothing
        Dim v_Link As VSDiagramLink

        ' Traitement 

        Dim v_Enum_links As IDictionaryEnumerator = mc_Links.GetEnumerator()
        Do While v_Enum_links.MoveNext()
            v_Link = CType(v_Enum_links.Value, VSDiagramLink)
            v_Box1 = CType(mc_Boxes.Item(v_Link.Key_Box1), VSDiagramBox)
            v_Box2 = CType(mc_Boxes.Item(v_Link.Key_Box2), VSDiagramBox)
            v_Link.Anchor1 = New Point(v_Box1.X + v_Box1.LinkAnchorOut, v_Box1.Y + FX_BoxHeights(v_Box1.Level))
            v_Link.Anchor2 = New Point(v_Box2.X + v_Box2.LinkAnchorIn, v_Box2.Y)
            ' A link to the middle box of the lower row is drawn straight: its end is moved under
            ' its start, and both bends collapse onto the anchors.
            If v_Box2.Symetry = 0 Then
                v_Link.Anchor2 = New Point(v_Link.Anchor1.X, v_Link.Anchor2.Y)
                v_Link.Break1 = v_Link.Anchor1
                v_Link.Break2 = v_Link.Anchor2
            Else
                ' Otherwise the link is an elbow. It goes down from box 1 to a bend
                ' LinkBreakHeight plus ArrowHeight above box 2, across, then down into box 2. With
                ' box 2 at y 198, a break height of 32 and ArrowHeight 0, the horizontal run lies
                ' at y 166.
                Dim v_LinkBreak_Y As Integer = v_Box2.Y - v_Box2.LinkBreakHeight - DX_ArrowHeight
                v_Link.Break1 = New Point(v_Link.Anchor1.X, v_LinkBreak_Y)
                v_Link.Break2 = New Point(v_Link.Anchor2.X, v_LinkBreak_Y)
            End If
            ' Advances the cursors so that the next link of each box takes that box's next anchor
            ' slot.
            v_Box1.LinkAnchorOut = v_Box1.LinkAnchorOut + v_Box1.AnchorSpacingOut
            v_Box2.LinkAnchorIn = v_Box2.LinkAnchorIn + v_Box2.AnchorSpacingIn
        Loop
    End Sub

    ' Recherche et réorganise les points "anchor" des liens verticaux entre:
    '   - (Niveau 0 -> niveau 1) et (niveau 1 -> niveau 2).
    Private Sub AlignLink_3Levels()
        ' Variables locales 
        Dim v_Box1 As VSDiagramBox = Nothing
        ' Positions links for a three-level diagram. Links from level 0 go into the central box,
        ' and links from the central box go down to level 2. Both kinds are in mc_Links and share
        ' one loop, using the same slot cursors as the two-level case.
        Dim v_Box2 As VSDiagramBox = Nothing
        Dim v_Link As VSDiagramLink

        ' Traitement 
        Dim v_Enum_links As IDictionaryEnumerator = mc_Links.GetEnumerator()
        Do While v_Enum_links.MoveNext()
            v_Link = CType(v_Enum_links.Value, VSDiagramLink)
            v_Box1 = CType(mc_Boxes.Item(v_Link.Key_Box1), VSDiagramBox)
            v_Box2 = CType(mc_Boxes.Item(v_Link.Key_Box2), VSDiagramBox)
            v_Link.Anchor1 = New Point(v_Box1.X + v_Box1.LinkAnchorOut, v_Box1.Y + FX_BoxHeights(v_Box1.Level))
            v_Link.Anchor2 = New Point(v_Box2.X + v_Box2.LinkAnchorIn, v_Box2.Y)

            ' A top box of rank 0 connects straight down. Here the start is moved over the central
            ' box's slot, the reverse of the bottom case, so the line stays vertical.
            If v_Box1.Symetry = 0 AndAlso v_Box1.Level = 0 Then
                ' Niveau 0 -> 1.
                v_Link.Anchor1 = New Point(v_Link.Anchor2.X, v_Link.Anchor1.Y)
                v_Link.Break1 = v_Link.Anchor1
                v_Link.Break2 = v_Link.Anchor2
            ElseIf v_Box2.Symetry = 0 AndAlso v_Box2.Level = 2 Then
                ' Niveau 1 -> niveau 2.
                ' Faire un trait vertical entre v_Box1 et v_Box2.
                v_Link.Anchor2 = New Point(v_Link.Anchor1.X, v_Link.Anchor2.Y)
                v_Link.Break1 = v_Link.Anchor1
                v_Link.Break2 = v_Link.Anchor2
            Else
                ' Links from the top row bend just below the top box, offset by that box's break
                ' height; the other links bend just above the bottom box. With box 1 at y 50,
                ' height 48, break height 16 and ArrowHeight 0, the run lies at 50 + 48 + 16 =
                ' 114.
                Dim v_LinkBreak_Y As Integer
                Select Case v_Box1.Level
                    Case 0
                        v_LinkBreak_Y = v_Box1.Y + FX_BoxHeights(v_Box1.Level) + v_Box1.LinkBreakHeight + DX_ArrowHeight
                    Case Else
                        v_LinkBreak_Y = v_Box2.Y - v_Box2.LinkBreakHeight - DX_ArrowHeight
                End Select
                v_Link.Break1 = New Point(v_Link.Anchor1.X, v_LinkBreak_Y)
                v_Link.Break2 = New Point(v_Link.Anchor2.X, v_LinkBreak_Y)
            End If

            v_Box1.LinkAnchorOut = v_Box1.LinkAnchorOut + v_Box1.AnchorSpacingOut
            v_Box2.LinkAnchorIn = v_Box2.LinkAnchorIn + v_Box2.AnchorSpacingIn
        Loop
    End Sub

    ' Déselectionne tout.
    Private Sub rf_UnSelectAll()
        ' Traitement 
        Dim v_Enum_Boxes As IDictionaryEnumerator = mc_Boxes.GetEnumerator()
        ' Clears the selection flag on the boxes, the stacked boxes and the links in mc_Links;
        ' mc_StackLinks is not walked. This method does not repaint: its callers invalidate
        ' afterwards.
        Dim v_Enum_StackBoxes As IDictionaryEnumerator = mc_StackBoxes.GetEnumerator()
        Dim v_Enum_Links As IDictionaryEnumerator = mc_Links.GetEnumerator()

        ' Déselection des boites.
        Do While v_Enum_Boxes.MoveNext()
            CType(v_Enum_Boxes.Value, VSDiagramBox).Selected = False
        Loop

        ' Déselection des boites empilées.
        Do While v_Enum_StackBoxes.MoveNext()
            CType(v_Enum_StackBoxes.Value, VSDiagramBox).Selected = False
        Loop

        ' Déselection des liens.
        Do While v_Enum_Links.MoveNext()
            CType(v_Enum_Links.Value, VSDiagramLink).Selected = False
        Loop

    End Sub

    ''' <summary>
    ''' Builds the box key "level-relation-id": level 0, relation 2 and box 15 give "0-2-15". The
    ''' "0" format pads nothing, so multi-digit parts keep their own length. Every lookup in
    ''' mc_Boxes and mc_StackBoxes depends on this exact format.
    ''' </summary>
    Private Function f_KeyFromInt(ByVal p_Level As Integer, ByVal p_Rel As Integer, ByVal p_Id_Box As Integer) As String
        Return p_Level.ToString(CStr(0)) & "-" & p_Rel.ToString(CStr(0)) & "-" & p_Id_Box.ToString()
    End Function

    ''' <summary>
    ''' A link that touches the central box is keyed by the other box's key alone, so a top box with
    ''' relation 3 and id 42 gives the link key "0-3-42". Only links between two other boxes get
    ''' "key1=&gt;key2". The central box is recognised by its id, not by its key.
    ''' </summary>
    Private Function f_LinkKeyFromInts(ByVal p_IdBox1 As Integer, ByVal p_IdBox2 As Integer, ByVal p_KeyBox1 As String, ByVal p_KeyBox2 As String) As String
        If p_IdBox1 = FX_Id_Box_CentralBox Then
            Return p_KeyBox2
        ElseIf p_IdBox2 = FX_Id_Box_CentralBox Then
            Return p_KeyBox1
        Else
            Return p_KeyBox1 & "=>" & p_KeyBox2
        End If

    End Function

    ''' <summary>
    ''' Creates a main box unless its key is already taken, in which case it returns Nothing. The
    ''' style values are copied from the control's current settings at this moment. TextLines
    ''' follows the central flag, while the drawn height still comes from the box's level in
    ''' AlignBoxes.
    ''' </summary>
    Private Function f_AddToCollection(ByVal p_Level As Integer, ByVal p_Id_Rel As Integer, ByVal p_Id_Box As Integer, ByVal p_IsCentralBox As Boolean) As VSDiagramBox
        ' Variables locales 
        Dim v_B As VSDiagramBox

        ' Traitement 
        Dim v_Key As String = f_KeyFromInt(p_Level, p_Id_Rel, p_Id_Box)

        If mc_Boxes.ContainsKey(v_Key) Then
            Return Nothing
        End If

        v_B = New VSDiagramBox(Me, v_Key, p_Level, p_Id_Box)

        With v_B
            .Font = Me.Font
            .Width = FX_Box_Width
            .ForeColor = Me.ForeColor
            .BackColor = FX_Box_BackColor
            .ContainerBackColor = Me.BackColor
            .BorderColor = FX_Box_BorderColor
            .TextLines = CInt(IIf(p_IsCentralBox, FX_CentralBoxLines, FX_BoxLines))
            .TextAlignment = FX_Box_TextAlignment
            mc_Boxes.Add(v_Key, v_B)
            Draw_Painted = False
        End With

        Return v_B
    End Function

    ''' <summary>
    ''' Creates a link between two boxes that are already in mc_Boxes; stacked boxes cannot be its
    ''' ends. For a top link the relation goes into box 1's key and box 2 uses relation 0; for a
    ''' bottom link it is the reverse. This matches how top, central and bottom boxes are keyed.
    ''' Returns Nothing when either box is missing or the link key already exists.
    ''' </summary>
    Public Function f_AddLink(ByVal p_Id_Link As Integer, ByVal p_Level1 As Integer, ByVal p_Id_Box1 As Integer, ByVal p_Level2 As Integer, ByVal p_Id_Box2 As Integer, ByVal p_Id_Relation As Integer, ByVal p_IsTopLink As Boolean) As VSDiagramLink
        ' Variables locales 
        Dim v_L As VSDiagramLink
        Dim v_Key As String
        Dim v_KeyBox1 As String
        Dim v_KeyBox2 As String

        ' Traitement 
        If p_IsTopLink Then
            v_KeyBox1 = f_KeyFromInt(p_Level1, p_Id_Relation, p_Id_Box1)
            v_KeyBox2 = f_KeyFromInt(p_Level2, 0, p_Id_Box2)
        Else
            v_KeyBox1 = f_KeyFromInt(p_Level1, 0, p_Id_Box1)
            v_KeyBox2 = f_KeyFromInt(p_Level2, p_Id_Relation, p_Id_Box2)
        End If

        If Not mc_Boxes.ContainsKey(v_KeyBox1.ToString()) Or Not mc_Boxes.ContainsKey(v_KeyBox2.ToString()) Then
            Return Nothing
        End If

        v_Key = f_LinkKeyFromInts(p_Id_Box1, p_Id_Box2, v_KeyBox1, v_KeyBox2)
        ' Because of f_LinkKeyFromInts, a second link between the central box and the same box key
        ' is refused here.
        If mc_Links.ContainsKey(v_Key) Then
            Return Nothing
        End If

        v_L = New VSDiagramLink(Me, v_Key, p_Id_Link)
        With v_L
            .Id_Box1 = p_Id_Box1
            .Id_Box2 = p_Id_Box2
            .Key_Box1 = v_KeyBox1
            .Key_Box2 = v_KeyBox2
            .LinkColor = Color.Black
            .IsTopLink = p_IsTopLink
        End With
        mc_Links.Add(v_Key, v_L)
        ' These counts size the anchor slots at the next AlignBoxes, so each link added here
        ' narrows the anchor spacing on both of its boxes.
        CType(mc_Boxes(v_KeyBox1), VSDiagramBox).IncLinksOut()
        CType(mc_Boxes(v_KeyBox2), VSDiagramBox).IncLinksIn()
        Draw_Painted = False

        Return v_L
    End Function

    ''' <summary>
    ''' Uses the same keying as f_AddLink, but stores the link in mc_StackLinks and needs no box to
    ''' exist: the link is kept even when neither key is found. Only duplicate link keys are
    ''' refused.
    ''' </summary>
    Public Function f_AddStackLink(ByVal p_Id_Link As Integer, ByVal p_Level1 As Integer, ByVal p_Id_Box1 As Integer, ByVal p_Level2 As Integer, ByVal p_Id_Box2 As Integer, ByVal p_Id_Relation As Integer, ByVal p_IsTopLink As Boolean) As VSDiagramLink
        ' Variables locales 
        Dim v_L As VSDiagramLink
        Dim v_Key As String
        Dim v_KeyBox1 As String
        Dim v_KeyBox2 As String

        ' Traitement 
        If p_IsTopLink Then
            v_KeyBox1 = f_KeyFromInt(p_Level1, p_Id_Relation, p_Id_Box1)
            v_KeyBox2 = f_KeyFromInt(p_Level2, 0, p_Id_Box2)
        Else
            v_KeyBox1 = f_KeyFromInt(p_Level1, 0, p_Id_Box1)
            v_KeyBox2 = f_KeyFromInt(p_Level2, p_Id_Relation, p_Id_Box2)
        End If

        v_Key = f_LinkKeyFromInts(p_Id_Box1, p_Id_Box2, v_KeyBox1, v_KeyBox2)
        If mc_StackLinks.ContainsKey(v_Key) Then
            Return Nothing
        End If

        v_L = New VSDiagramLink(Me, v_Key, p_Id_Link)
        With v_L
            .Id_Box1 = p_Id_Box1
            .Id_Box2 = p_Id_Box2
            .Key_Box1 = v_KeyBox1
            .Key_Box2 = v_KeyBox2
            .LinkColor = Color.Black
            .IsTopLink = p_IsTopLink
        End With
        mc_StackLinks.Add(v_Key, v_L)

        ' Main boxes are looked up first, then stacked boxes. A key found in neither collection
        ' updates no counter.
        If mc_Boxes.ContainsKey(v_KeyBox1.ToString()) Then
            CType(mc_Boxes(v_KeyBox1), VSDiagramBox).IncStackLinksOut()
        ElseIf mc_StackBoxes.ContainsKey(v_KeyBox1.ToString()) Then
            CType(mc_StackBoxes(v_KeyBox1), VSDiagramBox).IncStackLinksOut()
        End If

        If mc_Boxes.ContainsKey(v_KeyBox2.ToString()) Then
            CType(mc_Boxes(v_KeyBox2), VSDiagramBox).IncStackLinksIn()
        ElseIf mc_StackBoxes.ContainsKey(v_KeyBox2.ToString()) Then
            CType(mc_StackBoxes(v_KeyBox2), VSDiagramBox).IncStackLinksIn()
        End If

        Draw_Painted = False

        Return v_L
    End Function

    Public Function AddCentralBox(ByVal Id_Box As Integer) As VSDiagramBox
        ' Only the first successful call sets the central box; while one is set, every later call
        ' returns Nothing. The box goes on level NbLevels − 2, which is 1 for three levels and 0
        ' for two, matching the heights AlignBoxes gives those levels.
        If FX_Id_Box_CentralBox <= -1 Then
            Dim v_B As VSDiagramBox = f_AddToCollection(DX_NbLevels - 2, 0, Id_Box, True)
            If v_B IsNot Nothing Then
                ' The id is recorded only when the add succeeded, so a refused key leaves the
                ' diagram without a central box.
                FX_Id_Box_CentralBox = Id_Box
            End If
            Return v_B
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Adds a plain top box on level 0 with relation 0. AddTopLink must then be called with
    ''' relation 0 to find it.
    ''' </summary>
    Public Function AddTopBox(ByVal Id_Box As Integer) As VSDiagramBox
        Return f_AddToCollection(0, 0, Id_Box, False)
    End Function

    ''' <summary>
    ''' With SetMaxRelation(2), AddTopStackBox(7, 1) makes box 7 the header of relation 1, a main
    ''' box keyed "0-1-7". AddTopStackBox(8, 1) then stacks box 8 above it under "0-1-8". A relation
    ''' above the maximum gives an ordinary top box keyed with that relation.
    ''' </summary>
    Public Function AddTopStackBox(ByVal Id_Box As Integer, ByVal Id_Relation As Integer) As VSDiagramBox
        If Id_Relation <= FX_Max_Id_Relation Then
            ' Zero marks a free header slot, so a header whose id is 0 does not hold the slot: the
            ' next box of that relation also becomes a main box.
            If FX_Top_StackHeaders(Id_Relation) = 0 Then
                FX_Top_StackHeaders(Id_Relation) = Id_Box
                Return f_AddToCollection(0, Id_Relation, Id_Box, False)
            Else
                Return f_AddStackBox(0, Id_Relation, Id_Box, FX_Top_StackHeaders(Id_Relation))
            End If
        Else
            Return f_AddToCollection(0, Id_Relation, Id_Box, False)
        End If
    End Function

    ''' <summary>
    ''' Bottom boxes sit on the last level, whose index follows NbLevels.
    ''' </summary>
    Public Function AddBottomBox(ByVal Id_Box As Integer) As VSDiagramBox
        Return f_AddToCollection(DX_NbLevels - 1, 0, Id_Box, False)
    End Function

    ''' <summary>
    ''' Mirrors AddTopStackBox on the last level; its stacks grow downward in AlignBoxes.
    ''' </summary>
    Public Function AddBottomStackBox(ByVal Id_Box As Integer, ByVal Id_Relation As Integer) As VSDiagramBox
        If Id_Relation <= FX_Max_Id_Relation Then
            If FX_Bottom_StackHeaders(Id_Relation) = 0 Then
                FX_Bottom_StackHeaders(Id_Relation) = Id_Box
                Return f_AddToCollection(DX_NbLevels - 1, Id_Relation, Id_Box, False)
            Else
                Return f_AddStackBox(DX_NbLevels - 1, Id_Relation, Id_Box, FX_Bottom_StackHeaders(Id_Relation))
            End If
        Else
            Return f_AddToCollection(DX_NbLevels - 1, Id_Relation, Id_Box, False)
        End If
    End Function

    ''' <summary>
    ''' Needs a central box and three levels, since with two levels there is no row above the
    ''' central box. The top box must have been added with the same relation; otherwise f_AddLink
    ''' finds no box and returns Nothing.
    ''' </summary>
    Public Function AddTopLink(ByVal Id_Link As Integer, ByVal Id_Box As Integer, ByVal Id_Relation As Integer) As VSDiagramLink
        If FX_Id_Box_CentralBox <> -1 Then
            If DX_NbLevels < 3 Then
                Return Nothing
            End If
            Return f_AddLink(Id_Link, 0, Id_Box, 1, FX_Id_Box_CentralBox, Id_Relation, True)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Header boxes, and relations above the maximum, get ordinary links in mc_Links that
    ''' AlignLink_3Levels lays out. Any other box of a stacking relation gets a stack link from
    ''' f_AddStackLink.
    ''' </summary>
    Public Function AddTopStackLink(ByVal Id_Link As Integer, ByVal Id_Box As Integer, ByVal Id_Relation As Integer) As VSDiagramLink
        If FX_Id_Box_CentralBox <> -1 Then
            If DX_NbLevels >= 3 Then
                If Id_Relation > FX_Max_Id_Relation Then
                    Return f_AddLink(Id_Link, 0, Id_Box, 1, FX_Id_Box_CentralBox, Id_Relation, True)
                End If
                If FX_Top_StackHeaders(Id_Relation) = Id_Box Then
                    Return f_AddLink(Id_Link, 0, Id_Box, 1, FX_Id_Box_CentralBox, Id_Relation, True)
                Else
                    Return f_AddStackLink(Id_Link, 0, Id_Box, 1, FX_Id_Box_CentralBox, Id_Relation, True)
                End If
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Links the central box down to a bottom box of the given relation. Both levels are derived
    ''' from NbLevels, so it works with two or three levels.
    ''' </summary>
    Public Function AddBottomLink(ByVal Id_Link As Integer, ByVal Id_Box As Integer, ByVal Id_Relation As Integer) As VSDiagramLink
        If FX_Id_Box_CentralBox <> -1 Then
            Return f_AddLink(Id_Link, DX_NbLevels - 2, FX_Id_Box_CentralBox, DX_NbLevels - 1, Id_Box, Id_Relation, False)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Mirrors AddTopStackLink for the bottom row, without the three-level check.
    ''' </summary>
    Public Function AddBottomStackLink(ByVal Id_Link As Integer, ByVal Id_Box As Integer, ByVal Id_Relation As Integer) As VSDiagramLink
        If FX_Id_Box_CentralBox <> -1 Then
            If Id_Relation <= FX_Max_Id_Relation Then
                If FX_Bottom_StackHeaders(Id_Relation) = Id_Box Then
                    Return f_AddLink(Id_Link, DX_NbLevels - 2, FX_Id_Box_CentralBox, DX_NbLevels - 1, Id_Box, Id_Relation, False)
                End If
                Return f_AddStackLink(Id_Link, DX_NbLevels - 2, FX_Id_Box_CentralBox, DX_NbLevels - 1, Id_Box, Id_Relation, False)
            Else
                Return f_AddLink(Id_Link, DX_NbLevels - 2, FX_Id_Box_CentralBox, DX_NbLevels - 1, Id_Box, Id_Relation, False)
            End If
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Same as ClickInDiagram without the DiagramClick event, for callers that clear the selection
    ''' themselves.
    ''' </summary>
    Public Sub UnSelectAll()
        rf_UnSelectAll()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Takes a key in the f_KeyFromInt format. Main boxes are looked up before stacked ones.
    ''' </summary>
    Public Function GetBox(ByVal p_Key As String) As VSDiagramBox
        If mc_Boxes.Contains(p_Key) Then
            Return CType(mc_Boxes(p_Key), VSDiagramBox)
        ElseIf mc_StackBoxes.Contains(p_Key) Then
            Return CType(mc_StackBoxes(p_Key), VSDiagramBox)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Links are looked up before stack links, so for a key present in both collections the
    ''' mc_Links entry is returned.
    ''' </summary>
    Public Function GetLink(ByVal p_Key As String) As VSDiagramLink
        If mc_Links.Contains(p_Key) Then
            Return CType(mc_Links(p_Key), VSDiagramLink)
        ElseIf mc_StackLinks.Contains(p_Key) Then
            Return CType(mc_StackLinks(p_Key), VSDiagramLink)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns the first selected box in key order, main boxes before stacked boxes. v_Found is
    ''' needed because v_B still holds the last box visited when no box is selected.
    ''' </summary>
    Public Function GetBoxSelected() As VSDiagramBox
        ' Variables locales 
        Dim v_B As VSDiagramBox = Nothing

        ' Traitement 
        Dim v_Enum_Boxes As IDictionaryEnumerator = mc_Boxes.GetEnumerator()
        Dim v_Enum_StackBoxes As IDictionaryEnumerator = mc_StackBoxes.GetEnumerator()
        Dim v_Found As Boolean = False

        Do While v_Enum_Boxes.MoveNext()
            v_B = CType(v_Enum_Boxes.Value, VSDiagramBox)
            If v_B.Selected Then
                v_Found = True
                Exit Do
            End If
        Loop

        If Not v_Found Then
            Do While v_Enum_StackBoxes.MoveNext()
                v_B = CType(v_Enum_StackBoxes.Value, VSDiagramBox)
                If v_B.Selected Then
                    v_Found = True
                    Exit Do
                End If
            Loop
        End If

        If v_Found Then
            Return v_B
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Searches only mc_Links; OnMouseDown leaves at most one item selected at a time.
    ''' </summary>
    Public Function GetLinkSelected() As VSDiagramLink
        ' Variables locales 
        Dim v_Link As VSDiagramLink = Nothing

        ' Traitement 
        Dim v_Enum_Links As IDictionaryEnumerator = mc_Links.GetEnumerator()
        Dim v_Found As Boolean = False

        Do While v_Enum_Links.MoveNext()
            v_Link = CType(v_Enum_Links.Value, VSDiagramLink)
            If v_Link.Selected Then
                v_Found = True
                Exit Do
            End If
        Loop

        If v_Found Then
            Return v_Link
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Draws the diagram onto any Graphics, running the layout first when it is stale. Boxes are
    ''' drawn first, then stacked boxes, then links, so where they overlap the link lines lie over
    ''' the box fills.
    ''' </summary>
    Public Sub Print(ByVal g As Graphics)
        Dim v_Enum_Boxes As IDictionaryEnumerator = mc_Boxes.GetEnumerator()
        Dim v_Enum_StackBoxes As IDictionaryEnumerator = mc_StackBoxes.GetEnumerator()
        Dim v_Enum_Links As IDictionaryEnumerator = mc_Links.GetEnumerator()

        ' The enumerators taken above stay usable because AlignBoxes changes the boxes and links
        ' but adds or removes nothing from the collections.
        If Not Draw_Painted Then
            AlignBoxes()
        End If

        Do While v_Enum_Boxes.MoveNext()
            CType(v_Enum_Boxes.Value, VSDiagramBox).Draw(g)
        Loop
        Do While v_Enum_StackBoxes.MoveNext()
            CType(v_Enum_StackBoxes.Value, VSDiagramBox).Draw(g)
        Loop
        Do While v_Enum_Links.MoveNext()
            CType(v_Enum_Links.Value, VSDiagramLink).Draw(g)
        Loop
    End Sub

    ''' <summary>
    ''' Lays out lazily on the first paint after a change. Because AlignBoxes sets Width, Height,
    ''' Left and Top, this paint can also resize and move the control.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal pe As PaintEventArgs)
        Dim v_Enum_Boxes As IDictionaryEnumerator = mc_Boxes.GetEnumerator()
        Dim v_Enum_StackBoxes As IDictionaryEnumerator = mc_StackBoxes.GetEnumerator()
        Dim v_Enum_Links As IDictionaryEnumerator = mc_Links.GetEnumerator()

        If Not Draw_Painted Then
            AlignBoxes()
        End If

        Do While v_Enum_Boxes.MoveNext()
            CType(v_Enum_Boxes.Value, VSDiagramBox).Draw(pe.Graphics)
        Loop
        Do While v_Enum_StackBoxes.MoveNext()
            CType(v_Enum_StackBoxes.Value, VSDiagramBox).Draw(pe.Graphics)
        Loop
        Do While v_Enum_Links.MoveNext()
            CType(v_Enum_Links.Value, VSDiagramLink).Draw(pe.Graphics)
        Loop
    End Sub

    ''' <summary>
    ''' Removes every box and link, so the diagram can be filled again.
    ''' </summary>
    Public Sub Clear()
        ' Emptying the four collections and resetting the central id lets AddCentralBox succeed
        ' again.
        mc_Boxes.Clear()
        mc_StackBoxes.Clear()
        mc_Links.Clear()
        mc_StackLinks.Clear()
        FX_Id_Box_CentralBox = -1
        DX_HasStack = False
        ' Reallocating the header arrays at the current maximum forgets every stack header while
        ' keeping the relation range.
        SetMaxRelation(FX_Max_Id_Relation)
        Draw_Painted = False
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Relations 0 to p_Max_Id_Relation stack their boxes under the first box of the relation;
    ''' higher relations give ordinary boxes.
    ''' </summary>
    Public Sub SetMaxRelation(ByVal p_Max_Id_Relation As Integer)
        ' The arrays get p_Max_Id_Relation as their upper bound, so 2 gives slots 0 to 2. Math.Max
        ' turns any value below -1 into -1, which gives an empty array. The new arrays are all
        ' zero, so every earlier header is forgotten: call this before adding stacked boxes.
        FX_Max_Id_Relation = p_Max_Id_Relation
        FX_Top_StackHeaders = New Integer(Math.Max(p_Max_Id_Relation, -1)) {}
        FX_Bottom_StackHeaders = New Integer(Math.Max(p_Max_Id_Relation, -1)) {}
    End Sub

    ''' <summary>
    ''' A click on empty space: nothing stays selected and DiagramClick is raised.
    ''' </summary>
    Public Sub ClickInDiagram()
        ' Deselects, requests a repaint, then raises DiagramClick, so handlers already see nothing
        ' selected.
        rf_UnSelectAll()
        Me.Invalidate()
        RaiseEvent DiagramClick()
    End Sub

    ''' <summary>
    ''' The box under the point, stacked boxes included, or Nothing.
    ''' </summary>
    Private Function f_BoxAt(ByVal p_Location As Point) As VSDiagramBox
        ' Main boxes are tested before stacked boxes, each in key order, and the first rectangle
        ' containing the point wins.
        For Each v_Collection As SortedList In New SortedList() {mc_Boxes, mc_StackBoxes}
            For Each v_B As VSDiagramBox In v_Collection.Values
                If v_B.Rect.Contains(p_Location) Then Return v_B
            Next
        Next
        Return Nothing
    End Function

    Private Function f_LinkAt(ByVal p_Location As Point) As VSDiagramLink
        For Each v_L As VSDiagramLink In mc_Links.Values
            ' A link whose own Selectable is false is never returned, even when the point lies on
            ' it.
            If v_L.Selectable AndAlso v_L.Contains(p_Location.X, p_Location.Y) Then Return v_L
        Next
        Return Nothing
    End Function

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' Boxes win over links: links are hit-tested only when no box is under the pointer.
        Dim v_B As VSDiagramBox = f_BoxAt(e.Location)
        Dim v_L As VSDiagramLink = If(v_B Is Nothing, f_LinkAt(e.Location), Nothing)
        If v_B Is Nothing AndAlso v_L Is Nothing Then
            ClickInDiagram()
            Return
        End If
        ' Everything is cleared before the hit box or link is marked, so at most one item stays
        ' selected. Selected is already set when BoxClick or LinkClick is raised.
        rf_UnSelectAll()
        If v_B IsNot Nothing Then
            v_B.Selected = True
            Me.Invalidate()
            RaiseEvent BoxClick(Me, New VSDiagramBoxClicEventArgs(v_B, e.Button, e.Location))
        Else
            v_L.Selected = True
            Me.Invalidate()
            RaiseEvent LinkClick(Me, New VSDiagramLinkClicEventArgs(v_L, e.Button, e.Location))
        End If
    End Sub

    ''' <summary>
    ''' A double-click raises an event without changing the selection, checking boxes before links.
    ''' </summary>
    Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        Dim v_B As VSDiagramBox = f_BoxAt(e.Location)
        If v_B IsNot Nothing Then
            RaiseEvent BoxDoubleClick(Me, New VSDiagramBoxClicEventArgs(v_B, e.Button, e.Location))
            Return
        End If
        Dim v_L As VSDiagramLink = f_LinkAt(e.Location)
        If v_L IsNot Nothing Then
            RaiseEvent LinkDoubleClick(Me, New VSDiagramLinkClicEventArgs(v_L, e.Button, e.Location))
        End If
    End Sub

    Private Sub rf_BoxEvent(ByVal p_Box As VSDiagramBox)
    End Sub

    <System.ComponentModel.Category("Diagram")> _
    <System.ComponentModel.DefaultValue(3)> _
    <System.ComponentModel.Description("Nombre de niveaux (2 ou 3).")> _
    Public ReadOnly Property NbLevels() As Integer
        Get
            Return DX_NbLevels
        End Get
    End Property

    <System.ComponentModel.DefaultValue(30)> _
    <System.ComponentModel.Category("Diagram")> _
    <System.ComponentModel.Description("Espacement horizontal minimal entre 2 boites.")> _
    Public Property BoxSpacing() As Integer
        Get
            Return FX_BoxSpacing
        End Get
        Set(ByVal _BoxSpacing As Integer)
            ' Layout setters clear Draw_Painted but do not invalidate, so the new value appears at
            ' the next paint. BoxSpacing is used only between the boxes of the fullest level.
            FX_BoxSpacing = _BoxSpacing
            Draw_Painted = False
        End Set
    End Property

    <System.ComponentModel.DefaultValue(50)> _
    <System.ComponentModel.Category("Diagram")> _
    <System.ComponentModel.Description("Espacement vertical entre 2 niveaux.")> _
    Public Property LevelSpacing() As Integer
        Get
            Return FX_LevelSpacing
        End Get
        Set(ByVal _LevelSpacing As Integer)

            FX_LevelSpacing = _LevelSpacing
            Draw_Painted = False
        End Set
    End Property

    <System.ComponentModel.DefaultValue(0)> _
    <System.ComponentModel.Category("Diagram")> _
    <System.ComponentModel.Description("Hauteur des flêches (les liens entre 'LevelSpacing' et les boites).")> _
    Public Property ArrowHeight() As Integer
        Get
            Return DX_ArrowHeight
        End Get
        Set(ByVal _ArrowHeight As Integer)

            ' ArrowHeight is added to every gap between levels and to every link bend offset.
            DX_ArrowHeight = _ArrowHeight
            Draw_Painted = False

        End Set
    End Property

    <System.ComponentModel.DefaultValue(2)> _
    <System.ComponentModel.Category("Diagram")> _
    <System.ComponentModel.Description("Espacement vertical entre 2 boites empilées.")> _
    Public Property StackSpacing() As Integer
        Get
            Return FX_StackSpacing
        End Get
        Set(ByVal _StackSpacing As Integer)

            ' Affects both the height reserved for stacks and the position of each stacked box.
            FX_StackSpacing = _StackSpacing
            Draw_Painted = False

        End Set
    End Property

    <System.ComponentModel.DefaultValue(50)> _
    <System.ComponentModel.Category("Diagram")> _
    <System.ComponentModel.Description("Marge en haut et en bas du diagramme.")> _
    Public Property VerticalMargin() As Integer
        Get
            Return FX_VerticalMargin
        End Get
        Set(ByVal _VerticalMargin As Integer)
            FX_VerticalMargin = _VerticalMargin
            Draw_Painted = False
        End Set
    End Property

    <System.ComponentModel.DefaultValue(50)> _
    <System.ComponentModel.Category("Diagram")> _
    <System.ComponentModel.Description("Marge à gauche et à droite du diagramme.")> _
    Public Property HorizontalMargin() As Integer
        Get
            Return FX_HorizontalMargin
        End Get
        Set(ByVal _HorizontalMargin As Integer)
            FX_HorizontalMargin = _HorizontalMargin
            Draw_Painted = False
        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(System.Windows.Forms.ImageList), Nothing)> _
    <System.ComponentModel.Category("Diagram")> _
    <System.ComponentModel.Description("Le contrôle ImageList associé.")> _
    Public Property ImageList() As System.Windows.Forms.ImageList
        Get
            Return DX_ImageList
        End Get
        Set(ByVal _ImageList As System.Windows.Forms.ImageList)
            DX_ImageList = _ImageList
        End Set
    End Property

    <System.ComponentModel.DefaultValue(3)> _
    <System.ComponentModel.Category("Box")> _
    <System.ComponentModel.Description("Nombre de lignes de textes dans la boite centrale.")> _
    Public Property CentralBoxLines() As Integer
        Get
            Return FX_CentralBoxLines
        End Get
        Set(ByVal _CentralBoxLines As Integer)
            ' Values outside 1 to 5 are ignored and the previous count is kept. Boxes already
            ' added keep the TextLines they were created with.
            If _CentralBoxLines > 0 And _CentralBoxLines < 6 Then
                FX_CentralBoxLines = _CentralBoxLines
                Draw_Painted = False
            End If
        End Set
    End Property

    <System.ComponentModel.DefaultValue(3)> _
    <System.ComponentModel.Category("Box")> _
    <System.ComponentModel.Description("Nombre de lignes de textes dans les boites périphériques.")> _
    Public Property BoxLines() As Integer
        Get
            Return FX_BoxLines
        End Get
        Set(ByVal _BoxLines As Integer)
            ' Values outside 1 to 5 are ignored and the previous count is kept. Boxes already
            ' added keep the TextLines they were created with.
            If _BoxLines > 0 And _BoxLines < 6 Then
                FX_BoxLines = _BoxLines
                Draw_Painted = False
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property BoxHeight() As Integer()
        Get
            ' Returns the array from the last AlignBoxes itself, not a copy, and Nothing before
            ' the first layout. Each layout allocates a new array, so a kept reference stops
            ' following later layouts.
            Return FX_BoxHeights
        End Get
    End Property

    <System.ComponentModel.DefaultValue(150)> _
    <System.ComponentModel.Category("Box")> _
    <System.ComponentModel.Description("Largeur d'une boite.")> _
    Public Property BoxWidth() As Integer
        Get
            Return FX_Box_Width
        End Get
        Set(ByVal _BoxWidth As Integer)
            ' Used for every rectangle at the next layout; boxes already added keep the Width they
            ' were given at creation.
            FX_Box_Width = _BoxWidth
            Draw_Painted = False
        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(System.Drawing.Color), "White")> _
    <System.ComponentModel.Category("Box")> _
    <System.ComponentModel.Description("Couleur de fond des boites.")> _
    Public Property BoxBackColor() As Color
        Get
            Return FX_Box_BackColor
        End Get
        Set(ByVal _BoxBackColor As Color)
            ' Only stored here. f_AddToCollection and f_AddStackBox copy it into each box as it is
            ' created, and nothing here updates boxes already added.
            FX_Box_BackColor = _BoxBackColor
        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(System.Drawing.Color), "Black")> _
    <System.ComponentModel.Category("Box")> _
    <System.ComponentModel.Description("Couleur de bordure des boites.")> _
    Public Property BoxBorderColor() As Color
        Get
            Return FX_Box_BorderColor
        End Get
        Set(ByVal _BoxBorderColor As Color)
            ' Only stored here, like BoxBackColor: each box takes the value current when it is
            ' created.
            FX_Box_BorderColor = _BoxBorderColor
        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(System.Drawing.StringAlignment), "Near")> _
    <System.ComponentModel.Category("Box")> _
    <System.ComponentModel.Description("Alignement des lignes de texte dans les boites.")> _
    Public Property BoxTextAlignment() As StringAlignment
        Get
            Return FX_Box_TextAlignment
        End Get
        Set(ByVal _Box_TextAlignment As StringAlignment)
            ' Only stored here; boxes take the alignment current when they are created.
            FX_Box_TextAlignment = _Box_TextAlignment
        End Set
    End Property

    <System.ComponentModel.DefaultValue(30)> _
    <System.ComponentModel.Category("Link")> _
    <System.ComponentModel.Description("Largeur d'une étiquette de lien.")> _
    Public Property LinkLabelWidth() As Integer
        Get
            Return FX_LinkLabel_Width
        End Get
        Set(ByVal _FX_LinkLabel_Width As Integer)
            FX_LinkLabel_Width = _FX_LinkLabel_Width
        End Set
    End Property

    <System.ComponentModel.DefaultValue(18)> _
    <System.ComponentModel.Category("Link")> _
    <System.ComponentModel.Description("Hauteur d'une étiquette de lien.")> _
    Public Property LinkLabelHeight() As Integer
        Get
            Return FX_LinkLabel_Height
        End Get
        Set(ByVal _FX_LinkLabel_Height As Integer)
            FX_LinkLabel_Height = _FX_LinkLabel_Height
        End Set
    End Property

    <System.ComponentModel.DefaultValue(True)> _
    <System.ComponentModel.Category("Link")> _
    <System.ComponentModel.Description("Indique si les étiquettes de lien sont visibles.")> _
    Public Property LinkLabelVisible() As Boolean
        Get
            Return FX_LinkLabel_Visible
        End Get
        Set(ByVal _FX_LinkLabel_Visible As Boolean)
            FX_LinkLabel_Visible = _FX_LinkLabel_Visible
        End Set
    End Property

    <System.ComponentModel.DefaultValue(False)> _
    <System.ComponentModel.Category("Link")> _
    <System.ComponentModel.Description("Indique si les étiquettes sont affichées par dessus les flêches.")> _
    Public Property LinkLabelOnArrow() As Boolean
        Get
            Return FX_LinkLabel_OnArrow
        End Get
        Set(ByVal _FX_LinkLabel_OnArrow As Boolean)
            FX_LinkLabel_OnArrow = _FX_LinkLabel_OnArrow
        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(System.Drawing.Color), "Black")> _
    <System.ComponentModel.Category("Link")> _
    <System.ComponentModel.Description("Couleur de texte des étiquettes de lien.")> _
    Public Property LinkLabelForeColor() As Color
        Get
            Return FX_LinkLabelForeColor_
        End Get
        Set(ByVal _LinkLabelForeColor As Color)
            FX_LinkLabelForeColor_ = _LinkLabelForeColor
        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(System.Drawing.Color), "White")> _
    <System.ComponentModel.Category("Link")> _
    <System.ComponentModel.Description("Couleur de fond des étiquettes de lien.")> _
    Public Property LinkLabelBackColor() As Color
        Get
            Return FX_LinkLabel_BackColor
        End Get
        Set(ByVal _LinkLabel_BackColor As Color)
            FX_LinkLabel_BackColor = _LinkLabel_BackColor
        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(System.Drawing.Color), "White")> _
    <System.ComponentModel.Category("Link")> _
    <System.ComponentModel.Description("Couleur de bordure des étiquettes de lien.")> _
    Public Property LinkLabelBorderColor() As Color
        Get
            Return FX_LinkLabel_BorderColor
        End Get
        Set(ByVal _LinkLabel_BorderColor As Color)
            FX_LinkLabel_BorderColor = _LinkLabel_BorderColor
        End Set
    End Property

    <System.ComponentModel.DefaultValue(True)> _
    <System.ComponentModel.Category("Link")> _
    <System.ComponentModel.Description("Indique si les liens sont sélectionnables.")> _
    Public Property LinkSelectable() As Boolean
        Get
            Return DX_Link_Selectable
        End Get
        Set(ByVal _Link_Selectable As Boolean)
            DX_Link_Selectable = _Link_Selectable
        End Set
    End Property

    Public ReadOnly Property StackExists() As Boolean
        Get
            ' True once any stacked box has been added, until Clear.
            Return DX_HasStack
        End Get
    End Property

#Region "Collections_"
    ' Les boites 
    Private mc_Boxes As New SortedList()
    ' Les boites empilées.
    Private mc_StackBoxes As New SortedList()
    ' Les liens.
    Private mc_Links As New SortedList()
    ' Les liens d'empilage.
    Private mc_StackLinks As New SortedList()

#End Region

#Region "Fields_"
    ' Nombre de lignes de textes dans la boite centrale et les boites à droite et à gauche
    ' selon si le nombre de niveaux est égal à 2 ou 3.
    Private FX_CentralBoxLines As Integer
    Private FX_BoxLines As Integer
    Private FX_Box_Width As Integer
    ' Espacement horizontal entre deux boites.
    Private FX_BoxSpacing As Integer
    Private FX_Box_TextAlignment As Drawing.StringAlignment
    ' Espacement vertical entre deux niveaux (c-à-d: entre une ligne de boites et une
    ' autre ligne de boites).
    Private FX_LevelSpacing As Integer
    ' Espacement vertical entre 2 boites empilées.
    Private FX_StackSpacing As Integer
    ' Marge en haut et en bas du diagramme.
    Private FX_VerticalMargin As Integer
    ' Marge à gauche et à droite du diagramme.
    Private FX_HorizontalMargin As Integer
    Private FX_LinkSpacing As Integer

    ' Style des boites 
    Private FX_Box_BackColor As Color
    Private FX_Box_BorderColor As Color
    Private FX_LinkColor As Color
    Private FX_SelectedColor As Color

    ' Etiquettes de lien.
    Private FX_LinkLabel_BackColor As Color
    Private FX_LinkLabelForeColor_ As Color
    Private FX_LinkLabel_BorderColor As Color
    Private FX_LinkLabel_Visible As Boolean
    ' Largeur et hauteur
    Private FX_LinkLabel_Width As Integer
    Private FX_LinkLabel_Height As Integer
    Private FX_LinkLabel_OnArrow As Boolean

    Private DX_Link_Selectable As Boolean
    Private DX_ArrowHeight As Integer
    Private DX_ImageList As System.Windows.Forms.ImageList
    Private DX_NbLevels As Integer
    ''' <summary>
    ''' Box height per level index, filled by AlignBoxes from the line counts and the Font.
    ''' </summary>
    Private FX_BoxHeights As Integer()
    Private Draw_Painted As Boolean
    ''' <summary>
    ''' Id of the central box, or -1 when there is none.
    ''' </summary>
    Private FX_Id_Box_CentralBox As Integer
    Private DX_HasStack As Boolean
    ''' <summary>
    ''' Header box id per relation index, with 0 for a free slot; sized by SetMaxRelation and shared
    ''' by the stack box and stack link methods.
    ''' </summary>
    Private FX_Top_StackHeaders As Integer()
    Private FX_Bottom_StackHeaders As Integer()
    ''' <summary>
    ''' Highest relation whose boxes stack; -1 means no relation stacks.
    ''' </summary>
    Private FX_Max_Id_Relation As Integer
    Private DX_ToolTip As New ToolTip()

#End Region
#Region "delegates_"
    ''' <summary>
    ''' The handler has no parameters, so DiagramClick carries neither a sender nor a position.
    ''' </summary>
    Public Delegate Sub DiagramClickEventHandler()
#End Region

#Region "Events_"
    Public Event DiagramClick As DiagramClickEventHandler
    ''' <summary>
    ''' Raised by OnMouseDown after the clicked box has been selected.
    ''' </summary>
    Public Event BoxClick As VSDiagramBoxClicEventHandler
    Public Event LinkClick As VSDiagramLinkClicEventHandler
    Public Event BoxDoubleClick As VSDiagramBoxClicEventHandler
    Public Event LinkDoubleClick As VSDiagramLinkClicEventHandler

#End Region

End Class
