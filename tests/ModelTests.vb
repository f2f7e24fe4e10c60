Imports System.Reflection
Imports System.Windows.Forms

Public Class ModelTests
    <Fact>
    Public Sub LocalImagesOpenWithTheirImages()
        Dim lType As Type = GetType(SELConvert).Assembly.GetType("com.sap.bi.et.selector.api.QDuLocalImages")
        Using lControl As UserControl = CType(Activator.CreateInstance(lType, True), UserControl)
            Dim lImages As ImageList = CType(lType.GetField("_LocalImageList", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(lControl), ImageList)
            Assert.Equal(SELConvert.ToVarImageIndex(SELTOperatorType.Between) + 1, lImages.Images.Count)
            Assert.Equal(16, lImages.Images(SELConvert.ToImageIndex(SELTOperatorType.Between)).Width)
        End Using
    End Sub
End Class
