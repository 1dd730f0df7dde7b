''' <summary>
''' Class used for determining the size of object within an image.
''' </summary>
''' <remarks>
''' Samples single screen pixels along the middle row and column, moving outward from the screen
''' centre, and reports the four borders through FoundSize.
''' </remarks>
Public Class clsSize
    Public Event FoundSize(ImgTop As Integer, ImgBottom As Integer, ImgLeft As Integer, ImgRight As Integer)

    ' Used for defining area (pixel) to look at for color information. GetSystemMetrics gives the
    ' primary screen in pixels (SM_CXSCREEN 0, SM_CYSCREEN 1), the units BitBlt reads at any scaling.
    Dim screenWidth As Integer = GetSystemMetrics(0)
    Dim screenHeight As Integer = GetSystemMetrics(1)
    ''' <summary>
    ''' Integer division gives the centre: a 1920 by 1080 screen yields midHorz 960 and midVert 540.
    ''' </summary>
    Dim midHorz As Integer = screenWidth \ 2
    Dim midVert As Integer = screenHeight \ 2

    ' Used for storing a color value for a pixel.
    Dim screenPixel As New Drawing.Bitmap(1, 1, Drawing.Imaging.PixelFormat.Format32bppArgb)

    Public Declare Auto Function BitBlt Lib "gdi32.dll" Alias "BitBlt" _
    (
        ByVal hDC As IntPtr, _
        ByVal x As Integer, _
        ByVal y As Integer, _
        ByVal nWidth As Integer, _
        ByVal nHeight As Integer, _
        ByVal hSrcDC As IntPtr, _
        ByVal xSrc As Integer, _
        ByVal ySrc As Integer, _
        ByVal dwRop As Integer _
    ) _
    As Integer
    Public Declare Auto Function GetSystemMetrics Lib "user32.dll" (ByVal nIndex As Integer) As Integer

    Public Function GetColorAt(x As Integer, y As Integer) As Drawing.Color
        Dim location As New Drawing.Point(x, y)
        Return GetColorAt(location)
    End Function
    ''' <summary>
    ''' Copies one screen pixel into the 1x1 bitmap. FromHwnd(IntPtr.Zero) gives a Graphics over the
    ''' whole desktop.
    ''' </summary>
    Public Function GetColorAt(location As Drawing.Point) As Drawing.Color
        Try
            Using g2D As Drawing.Graphics = Drawing.Graphics.FromImage(screenPixel)
                Using screenGraph As Drawing.Graphics = Drawing.Graphics.FromHwnd(IntPtr.Zero)
                    Dim dc1 As IntPtr = screenGraph.GetHdc
                    ' SRCCOPY
                    BitBlt(g2D.GetHdc, 0, 0, 1, 1, dc1, location.X, location.Y, &HCC0020)
                    ' Each GetHdc needs its ReleaseHdc before the Graphics or its bitmap is used
                    ' again.
                    g2D.ReleaseHdc()
                    screenGraph.ReleaseHdc()
                End Using
            End Using
            Return screenPixel.GetPixel(0, 0)
        Catch ex As Exception
            clsError.ShowError(ex)
            ' A failed read returns Black (sum 0), so it counts as border for any BlackLevel of 0
            ' or more.
            Return Drawing.Color.Black
        End Try
    End Function

    Private Function GetColorValue(ByVal x As Integer, ByVal y As Integer) As Integer
        ' Create colors from image using Color object
        Dim c As System.Drawing.Color
        c = GetColorAt(x, y)

        ' CInt widens before adding, so the sum is not done in Byte. The range is 0 to 765: white
        ' gives 255 + 255 + 255 = 765, the slider maximum.
        Return CInt(c.R) + c.G + c.B
    End Function

    Public Sub GetSize()
        Try
            Dim ImgTop As Integer
            Dim ImgBottom As Integer
            Dim ImgRight As Integer
            Dim ImgLeft As Integer

            ImgTop = GetTop()
            ImgBottom = GetBottom()
            ImgRight = GetRight()
            ImgLeft = GetLeft()

            ' Only the vertical pair decides validity. All zeros tell the handler no object was
            ' found.
            If ImgTop < ImgBottom Then
                RaiseEvent FoundSize(ImgTop, ImgBottom, ImgLeft, ImgRight)
            Else
                RaiseEvent FoundSize(0, 0, 0, 0)
            End If
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub

    Private Function GetTop() As Integer
        ' GetTop(): Returns the Top position of object, finds the initial value by searching the
        ' picture with big steps. This approach (10 steps instead of 1000) will significantly
        ' improve performannce. After finding the first Y-position GetTop class
        ' will take small steps to find the actual border of the object.
        Dim TmpX As Integer = midHorz, TmpY As Integer
        Dim RetVal As Integer

        ' Coarse scan toward the top. BigStep must be positive, since a Step of 0 never advances.
        ' With midVert 540 and BigStep 10, a dark hit at 480 gives RetVal 490. The fine scan then
        ' walks down from 490.
        For TmpY = midVert To 0 Step -clsSettings.BigStep
            ' The comparison is inclusive: a pixel whose sum equals BlackLevel counts as border.
            If GetColorValue(TmpX, TmpY) <= clsSettings.BlackLevel Then
                RetVal = TmpY + clsSettings.BigStep
                Exit For
            End If

            ' If we never find a borderline, use the topmost.
            If TmpY <= clsSettings.BigStep Then
                RetVal = TmpY
                Exit For
            End If
        Next

        ' Go back a little and find Top value
        For TmpY = RetVal To 1 Step -1
            If GetColorValue(TmpX, TmpY) <= clsSettings.BlackLevel Then
                Exit For
            End If
        Next

        ' If no dark pixel is found, the loop ends with TmpY at 0.
        Return TmpY
    End Function

    Private Function GetBottom() As Integer
        ' GetBottom(): Returns the Bottom position of object, finds the initial value by searching the
        ' image with big steps. This approach (10 steps instead of 1000) will significantly
        ' improve performannce. After finding the first Y-posotion GetBottom class
        ' will take small steps to find the actual border of the object
        Dim TmpX As Integer = midHorz, TmpY As Integer
        Dim RetVal As Integer

        ' Coarse scan toward the bottom. A hit steps RetVal back one BigStep toward the centre, so
        ' the fine scan covers the gap.
        For TmpY = midVert To screenHeight Step clsSettings.BigStep
            If GetColorValue(TmpX, TmpY) <= clsSettings.BlackLevel Then
                RetVal = TmpY - clsSettings.BigStep
                Exit For
            End If

            ' If we never find a borderline, use the last position tried.
            If TmpY >= screenHeight - clsSettings.BigStep Then
                RetVal = TmpY
                Exit For
            End If
        Next

        ' Go back a little and find Bottom value
        For TmpY = RetVal To screenHeight
            If GetColorValue(TmpX, TmpY) <= clsSettings.BlackLevel Then
                Exit For
            End If
        Next

        ' If no dark pixel is found, the loop ends with TmpY at screenHeight + 1.
        Return TmpY
    End Function

    Private Function GetLeft() As Integer
        ' GetLeft(): Returns the Left position of object, finds the initial value by searching the
        ' image with big steps. This approach (10 steps instead of 1000) will significantly
        ' improve performannce. After finding the first Y-position GetLeft class
        ' will take small steps to find the actual border of the object.
        Dim TmpY As Integer = midVert, TmpX As Integer
        Dim RetVal As Integer

        For TmpX = midHorz To 0 Step -clsSettings.BigStep
            If GetColorValue(TmpX, TmpY) <= clsSettings.BlackLevel Then
                RetVal = TmpX + clsSettings.BigStep
                Exit For
            End If

            ' If we never find a borderline, use the leftmost.
            If TmpX <= clsSettings.BigStep Then
                RetVal = TmpX
                Exit For
            End If
        Next

        ' Go back a little and find Left value
        For TmpX = RetVal To 1 Step -1
            If GetColorValue(TmpX, TmpY) <= clsSettings.BlackLevel Then
                Exit For
            End If
        Next

        Return TmpX
    End Function

    Private Function GetRight() As Integer
        ' GetRight(): Returns the Right position of object, finds the initial
        ' value by searching the image with big steps. This approach
        ' (10 steps instead of 1000) will significantly improve perfomannce.
        ' After finding the first X-posotion GetRight class
        ' will take small steps to find the actual border of the object
        Dim TmpY As Integer = midVert, TmpX As Integer
        Dim RetVal As Integer

        For TmpX = midHorz To screenWidth Step clsSettings.BigStep
            If GetColorValue(TmpX, TmpY) <= clsSettings.BlackLevel Then
                RetVal = TmpX - clsSettings.BigStep
                Exit For
            End If


            'If we never find a borderline, use the last position tried.
            If TmpX >= screenWidth - clsSettings.BigStep Then
                RetVal = TmpX
                Exit For
            End If
        Next

        ' Go back a little and find Right value
        For TmpX = RetVal To screenWidth
            If GetColorValue(TmpX, TmpY) <= clsSettings.BlackLevel Then
                Exit For
            End If
        Next

        ' If no dark pixel is found, the loop ends with TmpX at screenWidth + 1.
        Return TmpX
    End Function

End Class
