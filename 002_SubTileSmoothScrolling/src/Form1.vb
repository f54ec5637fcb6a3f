Public Class Form1

    'Declare objects
    Dim bmpSurface As Bitmap        'Draw our surface to
    Dim pbSurface As PictureBox     'Surface to draw our bitmap on
    Dim gfxSurface As Graphics      'Graphics surface for drawing

    Dim bmpScrollBuffer As Bitmap
    Dim gfxScrollBuffer As Graphics

    'Define font
    Dim fontArial12 As Font
    Dim fontArial18 As Font

    'Define vars
    Dim scrollPos As PointF
    Dim oldScrollPos As PointF

    ''' <summary>
    ''' Flags stay set while a key is held, so movement comes from the timer, not keyboard repeat.
    ''' </summary>
    Dim keyState As keyStates ' "define" keyState, called keyState, of type keyStates (declared into subs)

    Public Structure keyStates
        Dim up As Boolean
        Dim down As Boolean
        Dim left As Boolean
        Dim right As Boolean
    End Structure

    Private Sub Form1_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        'Dispose all objects defined below
        bmpSurface.Dispose()
        pbSurface.Dispose()
        gfxSurface.Dispose()

        bmpScrollBuffer.Dispose()
        gfxScrollBuffer.Dispose()

        fontArial12.Dispose()
        fontArial18.Dispose()

        timer1.Dispose()

    End Sub ' Dispose objects when form is closed

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim onTileY As Integer
        Dim onTileX As Integer 'Start loop counters

        Me.Text = "Sub-Tile Buffer" ' Set form text
        Me.Size = New Point(816, 638) ' Set form size

        bmpSurface = New Bitmap(800, 600) ' Initialize bitmap
        pbSurface = New PictureBox 'Initialize picture box
        pbSurface.Parent = Me ' Put PB in parent form
        pbSurface.BackColor = Color.Black ' Set PB back color
        pbSurface.Dock = DockStyle.Fill ' Set PB to fill form

        pbSurface.Image = bmpSurface ' Put bitmap in PB
        gfxSurface = Graphics.FromImage(bmpSurface) ' Link graphics surface to bitmap

        fontArial12 = New Font("Arial", 12) ' Define fonts
        fontArial18 = New Font("Arial", 18)

        'Create scroll buffer
        bmpScrollBuffer = New Bitmap(32 * 27, 32 * 21)
        gfxScrollBuffer = Graphics.FromImage(bmpScrollBuffer)

        'Draw background
        gfxScrollBuffer.FillRectangle(Brushes.Gray, 0, 0, bmpScrollBuffer.Width, bmpScrollBuffer.Height)

        ' Draw actual screen
        gfxScrollBuffer.FillRectangle(Brushes.BlueViolet, 32, 32, 800, 608)


        'Draw border
        For onTileY = 0 To 18
            For onTileX = 0 To 24
                ' 25 by 19 tiles of 32 px from (32,32) reach 832 by 640, the same area as the
                ' violet fill.
                gfxScrollBuffer.DrawRectangle(Pens.White, 32 + (onTileX * 32), 32 + (onTileY * 32), 32, 32)
            Next onTileX
        Next onTileY

        'Draw label
        gfxScrollBuffer.DrawString("SCROLL BUFFER BORDER", fontArial12, Brushes.White, 0, 0)

        'Start timer
        timer1 = New Timer
        timer1.Interval = 10
        timer1.Enabled = True

    End Sub ' Load is ran when the form is loaded

    ''' <summary>
    ''' Auto-repeat KeyDown events only set the flag again, which has no further effect.
    ''' </summary>
    Private Sub Form1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        'If key is depressed, change keystate variable
        Select Case (e.KeyCode)
            Case Keys.Up, Keys.W
                keyState.up = True
            Case Keys.Down, Keys.S
                keyState.down = True
            Case Keys.Left, Keys.A
                keyState.left = True
            Case Keys.Right, Keys.D
                keyState.right = True

        End Select

    End Sub ' Subroutine gets keypresses

    Private Sub Form1_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

        'Escape will kill the application
        Select Case e.KeyCode

            ' Escape acts on key release, not press.
            Case Keys.Escape
                End

            Case Keys.Up, Keys.W
                keyState.up = False

            Case Keys.Down, Keys.S
                keyState.down = False

            Case Keys.Left, Keys.A
                keyState.left = False

            Case Keys.Right, Keys.D
                keyState.right = False

        End Select

    End Sub ' Get keyboard inputs

    Dim WithEvents timer1 As Timer
    ''' <summary>
    ''' Each tick moves 2 px per held direction.
    ''' </summary>
    Private Sub timer1_tick() Handles timer1.Tick

        ' A pressed key moves the buffer the opposite way to reveal that side; opposing keys held
        ' together cancel out.
        If keyState.down = True Then
            scrollPos.Y = scrollPos.Y - 2
            ' The buffer is 864 by 672, so an offset of -64 still fills all 800 columns and 608 of
            ' 600 rows; past that, uncovered bitmap would show.
            If scrollPos.Y < -64 Then scrollPos.Y = -64
        End If
        If keyState.up = True Then
            scrollPos.Y = scrollPos.Y + 2
            If scrollPos.Y > 0 Then scrollPos.Y = 0
        End If
        If keyState.right = True Then
            scrollPos.X = scrollPos.X - 2
            ' Same clamp for X: 864 - 64 = 800, exactly the surface width.
            If scrollPos.X < -64 Then scrollPos.X = -64
        End If
        If keyState.left = True Then
            scrollPos.X = scrollPos.X + 2
            If scrollPos.X > 0 Then scrollPos.X = 0
        End If

        'Draw scroll buffer to screen, having offset scroll properly
        gfxSurface.DrawImage(bmpScrollBuffer, scrollPos)

        'print scroll value
        gfxSurface.DrawString(scrollPos.ToString, fontArial18, Brushes.White, 650, 0)

        'Copy bitmap to picture box
        pbSurface.Image = bmpSurface

    End Sub

End Class
