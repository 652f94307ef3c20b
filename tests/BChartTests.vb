Imports AxBchartLib
Imports Solrato.Data.DataManagementBase

Public Class BChartTests

    <Fact>
    Public Sub MulticasterHandsHandlerChoicesBackToTheChart()
        Using chart As New AxBchart()
            ' The handler cancels only for dialog 4 raised by this chart, and the test checks that
            ' the multicaster copies that choice back into its ByRef cancel argument.
            AddHandler chart.DlgBoxShow, Sub(sender, e) e.bCancel = (e.nDlgBox = 4 AndAlso sender Is chart)
            ' Zeroing the key code here must reach the caller, so the key of 65 passed by
            ' reference should come back as 0.
            AddHandler chart.KeyDownEvent, Sub(sender, e) e.keyCode = 0S
            Dim multicaster As New AxBchartEventMulticaster(chart)
            Dim cancel As Boolean = False
            Dim key As Short = 65S
            multicaster.DlgBoxShow(4, cancel)
            multicaster.KeyDown(key, 0S)
            Assert.True(cancel)
            Assert.Equal(0S, key)
        End Using
    End Sub

    <Fact>
    Public Sub LinkedCurveAndCursorAreReadBackByHitTestAfterRescale()
        Using chart As New AxBchart() With {.Size = New Drawing.Size(600, 400)}, curve As New BDataCurve(BDataCurveType.XY, BDataCurveClass.Sensorgram, BDataCurveDataType.Floats)
            curve.SetArrays(New Single() {0, 10, 20, 30, 40}, New Single() {100, 200, 400, 300, 100})
            Dim crvId As Integer = curve.CreateLinkedBChartCurve(chart.lChart, "Fc 1")
            Assert.Equal(0, BChart5.cAxisAdjustScale(chart.lChart, BChart5.BCAX_X, 0))
            Assert.Equal(0, BChart5.cAxisAdjustScale(chart.lChart, BChart5.BCAX_Y, 0))
            chart.AxisId = 2
            Assert.Equal(400.0, chart.AxisMax)

            Dim x, y As Integer, ptInx As Integer
            ' Point 2 is (20, 400). Its device position, offset by 2 pixels, must still hit that
            ' curve point.
            chart.UP2DP(20, 400, x, y)
            Assert.Equal(crvId, BChart5.cPt2Crv(chart.lChart, x + 2, y + 2, ptInx))
            Assert.Equal(2, ptInx)

            Dim cursorId As Integer = BChart5.cCursorCreate(chart.lChart, BChart5.BCCT_VERT, 0)
            BChart5.cCursorAutoMove(chart.lChart, cursorId, 1, crvId)
            ' With the cursor following the curve, x 25 lies midway between (20, 400) and (30,
            ' 300), so the position read back is 350.
            BChart5.cCursorMove(chart.lChart, cursorId, 25, 0)
            Dim cx, cy As Double
            BChart5.cCursorGetPos(chart.lChart, cursorId, cx, cy)
            Assert.Equal(350.0, cy, 6)
            chart.UP2DP(25, 0, x, y)
            ' The cursor spans the chart vertically, so any y, here 50, near its x finds it.
            Assert.Equal(cursorId, BChart5.cPt2Cursor(chart.lChart, x + 3, 50))
        End Using
    End Sub

End Class
