''' <summary>Paint rows are pieces "text@font@colour@x@y" joined by "#".</summary>
Public Class BuildPaintDataTests
    Private Shared ReadOnly Box As New PictureBox With {.Size = New Size(360, 330)}

    Private Shared Function Pieces(ParamArray lines As String()) As List(Of String())
        ' Each paint row is split on "#" into pieces and each piece on "@" into fields. So p(0) is
        ' the text, p(2) the colour, p(3) the x and p(4) the y.
        Return New BuildPaintData(lines.ToList(), Box).Result.SelectMany(Function(r) r.Split("#"c)).Select(Function(p) p.Split("@"c)).ToList()
    End Function

    Private Shared Function Find(pieces As List(Of String()), text As String) As String()
        ' First throws when no piece has this text, so a missing piece fails the test right here.
        Return pieces.First(Function(p) p(0) = text)
    End Function

    <Fact>
    Sub RootsFractionsEqualsAlignmentAndColoursAreLaidOut()
        Dim root = Pieces("r23")
        Assert.Equal({"¡", "¢", "¢", "2", "3"}, root.Select(Function(p) p(0)))
        ' The two "¢" pieces share their x positions with the digits "2" and "3".
        Assert.Equal({root(3)(3), root(4)(3)}, {root(1)(3), root(2)(3)})

        Dim fraction = Pieces("2/3")
        ' The numerator sits at y -11, the bar "¥" at 0 and the denominator at 11, so a fraction
        ' spans three rows.
        Assert.Equal("-11", Find(fraction, "2")(4))
        Assert.Equal("0", Find(fraction, "¥")(4))
        Assert.Equal("11", Find(fraction, "3")(4))

        Dim aligned = Pieces("ab=5", "&4")
        ' The "&" line lines up its next piece with the x of the "=" in the row above.
        Assert.Equal(Find(aligned, "=")(3), Find(aligned, "4")(3))

        Dim coloured = Pieces("ó12")
        Assert.Equal({"1", "2"}, coloured.Select(Function(p) p(0)))
        ' A leading "ó" is not drawn as a piece. It becomes the colour field of the pieces after
        ' it and does not shift their x.
        Assert.Equal({"ó", "ó"}, coloured.Select(Function(p) p(2)))
        Assert.Equal(Pieces("12")(0)(3), coloured(0)(3))
    End Sub

    <Fact>
    Sub ARootOverAFractionAndABracketedFractionGrowToThreeTiers()
        Dim root = Pieces("r[3/4]")
        Assert.Equal({"-11", "0", "11"}, {Find(root, "¬")(4), Find(root, "«")(4), Find(root, "ª")(4)})
        Assert.True(root.Where(Function(p) p(0) = "®").All(Function(p) p(4) = "-11"))
        Assert.Equal({"-11", "11"}, {Find(root, "3")(4), Find(root, "4")(4)})

        Dim squared = Pieces("(2/3)²")
        Assert.Equal({"-11", "0", "11"}, {Find(squared, "À")(4), Find(squared, "Á")(4), Find(squared, "Â")(4)})
        Assert.Equal("-11", Find(squared, "²")(4))
        ' On the squared bracket, the piece "à" is laid out to the right of "¦".
        Assert.True(CSng(Find(squared, "à")(3)) > CSng(Find(squared, "¦")(3)))
    End Sub
End Class
