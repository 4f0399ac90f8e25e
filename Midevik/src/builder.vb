' Builds the parameter panels of the main form from Model's parameter table. BuildControls walks
' the parameters by index. For each one it finds or creates a category panel on the parent and a
' group panel inside it, matched by caption text, and adds a caption label and a value control
' wrapped in a View. Each group's height comes from its parameter count, and each parameter sits
' on the row given by its GroupPosition. ArrangeBlocks then lays out the groups of the state and
' control categories in two columns of equal-height rows, and BuildControls stacks those
' categories top to bottom and returns the first free y position.
Imports mvc

Module Builder
#Region "Constants"
    ''' <summary>
    ''' The layout grid is in pixels. Captions span x 10 to 175, value controls start at 6 + 165 +
    ''' 10 = 181, and row n of a group sits at y = 32 + 28 * n.
    ''' </summary>
    Public Const cMargin As Integer = 10
    Private Const cControlVerticalMargin As Integer = 6

    Private Const cCaptionWidth As Integer = 165
    Private Const cControlHeight As Integer = 22
    Private Const cControlWidth As Integer = 88
    Private Const cCaptionMargin As Integer = 6
    ''' <summary>
    ''' Two 309-wide group columns with 10-pixel margins fit inside a 649-wide category: 10 + 309 +
    ''' 10 + 309 + 10 = 647.
    ''' </summary>
    Private Const cGroupWidth As Integer = 309
    Private Const cGroupTop = 32
    Public Const cCategoryWidth As Integer = 649
    Private Const cRowSize As Integer = 28
#End Region

#Region "create controls"

    ''' <summary>
    ''' Returns the group panel whose caption matches the group's name, and creates it under the
    ''' category panel if none exists. All parameters of a group therefore share one panel, and
    ''' groups with the same name would share it too.
    ''' </summary>
    Private Function GetOrCreateBlock(cat As nbm_types.cm_category, group As nbm_types.cm_group, parent As Control, col As Color) As GroupPanel
        Dim title As String = Model.GroupName(group)
        If parent.Controls IsNot Nothing Then
            For Each ctrl As GroupPanel In parent.Controls.OfType(Of GroupPanel)()
                If ctrl.Text = title Then
                    Return ctrl
                End If
            Next ctrl
        End If

        Dim newBlock As New GroupPanel With {
            .BorderStyle = BorderStyle.FixedSingle,
            .Parent = parent,
            .Width = cGroupWidth
        }
        With newBlock
            .AutoSize = False
            .BackColor = col
            .Text = title
            .TextColor = Color.FromArgb(&HFFE53300)
            ' The group is kept in Tag so that ArrangeBlocks can look up its grid location.
            .Tag = group
            .Name = "grp" & Replace(Replace(title, " ", "_"), "/", "_")
            ' The height fits every row: 4 parameters give 32 + 4 * 28 + 6 = 150 pixels.
            .Height = cGroupTop + Model.GroupParamCount(cat, group) * cRowSize + cControlVerticalMargin
            .Show()
        End With
        Return newBlock
    End Function

    ''' <summary>
    ''' Finds the category panel by caption or creates one. A GroupPanel is also a Panel, so the
    ''' search matches any panel on the parent with that text. The position is set only on creation,
    ''' and ArrangeBlocks sets Top later.
    ''' </summary>
    Private Function GetOrCreateCategory(cat As nbm_types.cm_category, parent As Control, top As Integer, col As Color) As Panel
        Dim title As String = Model.CategoryName(cat)
        If parent.Controls IsNot Nothing Then
            For Each ctrl As Panel In parent.Controls.OfType(Of Panel)()
                If ctrl.Text = title Then
                    Return ctrl
                End If
            Next ctrl
        End If

        Dim newBlock As New GroupPanel With {
            .BorderStyle = BorderStyle.FixedSingle,
            .Parent = parent,
            .Width = cCategoryWidth
        }
        With newBlock
            .AutoSize = False
            .Text = title
            ' The category value in Tag is what ArrangeBlocks passes to Model.GroupLocation.
            .Tag = cat
            .BackColor = col
            .TextColor = Color.White
            .Location = New Point(cMargin, top)
            .Name = "cat" & Replace(Replace(title, " ", "_"), "/", "_")
            .Show()
        End With
        Return newBlock
    End Function


    ''' <summary>
    ''' Places a value control on the row for pos in the value column, sized 88 by 22. For example,
    ''' pos 2 gives y = 32 + 2 * 28 = 88.
    ''' </summary>
    Private Sub SetLocationAndSize(ByRef ctl As Control, pos As Integer, ByRef parent As Control)
        If ctl Is Nothing Then Exit Sub
        ctl.Location = New Point(cCaptionMargin + cCaptionWidth + cMargin, (cGroupTop + pos * cRowSize))
        ctl.Parent = parent
        ctl.Size = New Size(cControlWidth, cControlHeight)
        ctl.Show()
    End Sub

    ''' <summary>
    ''' Creates the caption label and value control for one parameter. dh_label parameters get no
    ''' caption, so the View receives Nothing as its label.
    ''' </summary>
    Private Function GetOrCreateView(param As Parameter, grp As Panel) As View
        Dim result As View
        Dim lbl As Label = Nothing

        If param.DisplayHint <> nbm_types.cm_displayHint.dh_label Then
            ' The caption is right-aligned in x 10 to 175, so its text ends 6 pixels before the
            ' value control at x 181.
            lbl = New Label With {
                .Text = param.Caption,
                .Location = New Point(cMargin, cGroupTop + param.GroupPosition * cRowSize),
                .AutoSize = False,
                .Size = New Size(cCaptionWidth, 16),
                .Parent = grp,
                .Name = "lbl" & param.Name,
                .TextAlign = ContentAlignment.MiddleRight
            }
            lbl.Show()
        End If

        If param.DisplayHint = nbm_types.cm_displayHint.dh_number Then
            Dim ftb As New FlatTextbox With {
                .Name = "ftb" & param.Name
            }
            SetLocationAndSize(ftb, param.GroupPosition, grp)
            ' Number parameters are bound with hexadecimal text.
            result = New View(ftb, param.Index, lbl, View.TextType.ttHexadecimal, True)

        ElseIf param.DisplayHint >= nbm_types.cm_displayHint.LedOrangeGreen AndAlso
            param.DisplayHint <= nbm_types.cm_displayHint.LedRedYellow Then
            ' Every hint from LedOrangeGreen through LedRedYellow shows as an LED, which relies on
            ' those enum values being contiguous.
            Dim led As New led With {
                .Name = "led" & param.Name
            }
            SetLocationAndSize(led, param.GroupPosition, grp)
            led.Size = New Size(cControlHeight, 15)
            led.Size = New Size(cControlWidth, cControlHeight)
            led.BackColor = Color.FromArgb(&HFFD6D6D6)
            result = New View(led, param.Index, lbl, False)
            ' The LED's final size of 22 by 15 is set after the View is built.
            led.Size = New Size(cControlHeight, 15)

        ElseIf param.DisplayHint = nbm_types.cm_displayHint.dh_label Then
            Dim lblTxt As New Label With {
                .Name = "txt" & param.Name
            }
            SetLocationAndSize(lblTxt, param.GroupPosition, grp)
            result = New View(lblTxt, param.Index, lbl, False)

        ElseIf param.DisplayHint = nbm_types.cm_displayHint.dh_checkbox Then
            Dim chk As New ChkboxSizable With {
                .Name = "chk" & param.Name
            }
            SetLocationAndSize(chk, param.GroupPosition, grp)
            ' The check box is made 25 high and raised 3 pixels, so it spans from y - 3 to y + 22
            ' of its row.
            chk.Height = 25
            With chk
                .Top -= 3
            End With
            result = New View(chk, param.Index, lbl, False)

        ElseIf param.DisplayHint = nbm_types.cm_displayHint.dh_buttonNO Then
            ' Buttons are placed directly rather than through SetLocationAndSize, one pixel above
            ' the row and 23 pixels high.
            Dim btn As New Button With {
                .Location = New Point((cCaptionMargin + cCaptionWidth + cMargin), (cGroupTop + param.GroupPosition * cRowSize - 1)),
                .Size = New Size(cControlWidth, 23),
                .Name = "btn" & param.Name,
                .Parent = grp
            }
            ' The dh_buttonNO hint passes True as the third View argument, and dh_buttonNC passes
            ' False. Otherwise the two branches are the same.
            result = New View(btn, param.Index, True, lbl, False)
            btn.Show()

        ElseIf param.DisplayHint = nbm_types.cm_displayHint.dh_buttonNC Then
            Dim btn As New Button With {
                .Location = New Point((cCaptionMargin + cCaptionWidth + cMargin), (cGroupTop + param.GroupPosition * cRowSize - 1)),
                .Parent = grp,
                .Size = New Size(cControlWidth, 23),
                .Name = "btn" & param.Name
            }
            result = New View(btn, param.Index, False, lbl, False)
            btn.Show()

        Else
            ' Any display hint not handled above becomes a combo box.
            Dim cmb As New ComboBox
            SetLocationAndSize(cmb, param.GroupPosition, grp)
            With cmb
                .Name = "cmb" & param.Name
            End With
            result = New View(cmb, param.Index, lbl, False)
        End If

        Return result

    End Function

#End Region

#Region "Arrange"

    ''' <summary>
    ''' Lays out the group panels of one category in two columns. Each group's grid column X and row
    ''' Y from GroupLocation become the number X + 2 * Y, so (0, 0), (1, 0), (0, 1) and (1, 1) give
    ''' 0, 1, 2 and 3. Even numbers go in the left column and odd numbers in the right.
    ''' </summary>
    Private Sub ArrangeBlocks(catBox As Panel, top As Integer)
        Dim blocks As List(Of Panel) = catBox.Controls.OfType(Of Panel)().ToList()
        Dim nBlocks As Integer = blocks.Count

        For Each block As Panel In blocks
            Dim location As Point = Model.GroupLocation(CType(catBox.Tag, nbm_types.cm_category), CType(block.Tag, nbm_types.cm_group))
            ' TabIndex stores the sequence number, which also becomes the tab order.
            block.TabIndex = location.X + location.Y * 2
        Next block

        ' Both columns start at cGroupTop, 32 pixels below the category's top.
        Dim Vpos1 As Integer = cGroupTop
        Dim Vpos2 As Integer = cGroupTop
        Dim prevBlock As Panel = blocks(0)

        ' Each pass places the block whose number equals tab. A block whose number lies outside 0
        ' to the count minus 1 is never placed.
        For tab As Integer = 0 To nBlocks - 1
            For Each block As Panel In blocks
                If tab <> block.TabIndex Then Continue For

                If tab Mod 2 = 0 Then
                    prevBlock = block
                    block.Location = New Point(cMargin, Vpos1)
                    Vpos1 += prevBlock.Height + cMargin

                Else
                    ' A right block sits at x = 2 * 10 + 309 = 329, and prevBlock is the left
                    ' block of the same row. For a left block 150 high and a right block 178 high,
                    ' Vpos1 goes from 32 to 192. The right block is taller, so the left block
                    ' grows to 178 and Vpos1 becomes 220, matching Vpos2 = 32 + 178 + 10 = 220.
                    block.Location = New Point(2 * cMargin + cGroupWidth, Vpos2)
                    If block.Height < prevBlock.Height Then
                        block.Height = prevBlock.Height
                    Else
                        Vpos1 += (block.Height - prevBlock.Height)
                        prevBlock.Height = block.Height
                    End If
                    Vpos2 += block.Height + cMargin
                End If
                Exit For
            Next block
        Next tab

        catBox.Top = top
        ' The category's height covers the taller column plus one pixel.
        catBox.Height = Math.Max(Vpos1, Vpos2) + 1
    End Sub

#End Region

    Public Function BuildControls(parent As Control, top As Integer, catCol As Color, grpCol As Color) As Integer
        Dim postop As Integer = top + cMargin
        ' Parameters are built from index 1 to ParameterCount - 1, so index 0 is never built.
        Dim index As UInteger = Model.ParameterCount - 1
        For n As UInteger = 1 To index
            Dim param As New Parameter(n)
            Dim catBox As Panel = GetOrCreateCategory(param.Category, parent, postop, catCol)
            Dim grp As Panel = GetOrCreateBlock(param.Category, param.Group, catBox, grpCol)
            GetOrCreateView(param, grp)
        Next n

        ' Only the state and control categories are arranged and stacked. Both must have groups,
        ' or ArrangeBlocks throws.
        For cat As nbm_types.cm_category = nbm_types.cm_category.cat_state To nbm_types.cm_category.cat_control
            Dim catBox As Panel = GetOrCreateCategory(cat, parent, postop, catCol)
            ' Each category's top is set to postop, and the next category begins 10 pixels below
            ' it. With top 0, a first category 221 high puts the second at 10 + 221 + 10 = 241.
            ArrangeBlocks(catBox, postop)
            postop += catBox.Height + cMargin
        Next cat
        Return postop
    End Function
End Module
