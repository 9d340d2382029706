' Runs a two-level focus stack over a numbered range of photos and records the result for the
' summary form. SubApilado splits the range into overlapping groups. For each group it rebuilds a
' tmp folder with the photos (copied, downscaled or cropped) and runs the external program chosen
' by ProgramaApilado with the edSubapilado method, then checks for the SubStack file. Several
' sub-stacks are stacked again with the edApilado method; a single one is copied. The caller sets
' ProgramaApilado before Load, and Cancel works through bCancelar, polled while Log and PausaMS
' pump messages.
Imports System.IO
Imports Macrofotografia.frmPrincipal
Imports System.Drawing.drawing2d
Imports System.Xml

''' <summary>
''' One instance is kept for repeated runs. A user close only hides it while it is modeless, and
''' SubApilado shows and hides it itself, so the control values carry over from one run to the next.
''' </summary>
Public Class frmSubApilado
    Public Modo As frmPrincipal.ModoSubStack
    ''' <summary>
    ''' Only the Cancel button sets this to True, and each SubApilado run clears it at its start.
    ''' The run polls it between steps. When it is set, the run hides the form and returns, leaving
    ''' the tmp folder and any SubStack files already written.
    ''' </summary>
    Public bCancelar As Boolean = False
    ''' <summary>
    ''' Picks which program's methods Load offers and under which cfg keys FormClosing stores the
    ''' chosen method names. Load reads it once, so it has to be set before the form is first
    ''' loaded.
    ''' </summary>
    Public ProgramaApilado As frmPrincipal.ProgramaApilado
    ''' <summary>
    ''' Every message text and the String01 and String02 file-name prefixes come from this resource
    ''' set. Changing a resource therefore also changes which photo files are read and which result
    ''' names are written.
    ''' </summary>
    Public RM As System.Resources.ResourceManager = New System.Resources.ResourceManager("Macrofotografia.StringResources", System.Reflection.Assembly.GetExecutingAssembly)

#Region "Ventana y eventos de ventana"
    ''' <summary>
    ''' When the user closes the modeless form it is only hidden and the close is cancelled, so
    ''' the same instance and its controls survive for the next run; a modal one closes, which
    ''' does not dispose it. The current values are written to cfg, with method names stored per
    ''' program. Other close reasons close normally without saving.
    ''' </summary>
    Private Sub frmSubApilado_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only a user close saves settings. Closes for other reasons skip this block, so values
        ' edited since the last user close are not written to cfg.
        If e.CloseReason = CloseReason.UserClosing Then
            ' Mono enables the windows behind a modal form again only when it really closes.
            If Not Modal Then
                Me.Hide()
                e.Cancel = True
            End If
            ' These eight numeric values are the ones Load reads back. They keep the first-stage
            ' and sub-stage radius, smoothing and contrast separate, together with the group size
            ' and the overlap.
            cfg.SubApiladoRadio1 = edApiladoHeliconRadio.Value
            cfg.SubApiladoSuavizado1 = edApiladoHeliconSuavizado.Value
            cfg.SubApiladoContraste1 = edApiladoContraste.Value
            cfg.SubApilado = edSubapiladoValor.Value
            cfg.SubApiladoRadio2 = edSubapiladoHeliconRadio.Value
            cfg.SubApiladoSuavizado2 = edSubapiladoHeliconSuavizado.Value
            cfg.SubApiladoSolapamiento = edSolapamientoValor.Value
            cfg.SubApiladoContraste2 = edSubapiladoContraste.Value
            ' Method names are stored per program because each program fills the combo boxes with
            ' different items. A name saved under one program would match no item offered for
            ' another.
            Select Case ProgramaApilado
                Case ProgramaApilado.Helicon
                    cfg.ApiladoMetodoHelicon = edApilado.Text
                    cfg.SubApiladoMetodoHelicon = edSubapilado.Text
                Case ProgramaApilado.CombineZP
                    cfg.ApiladoMetodoCombineZP = edApilado.Text
                    cfg.SubApiladoMetodoCombineZP = edSubapilado.Text
                Case ProgramaApilado.Zerene
                    cfg.ApiladoMetodoZerene = edApilado.Text
                    cfg.SubApiladoMetodoZerene = edSubapilado.Text
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Mono's ShowDialog disables every open form, a hidden one too, and a disabled form cannot be
    ''' shown modal or used; so this window, hidden when closed, is enabled again while hidden.
    ''' </summary>
    Private Sub frmSubApilado_EnabledChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.EnabledChanged
        If Not Visible And Not Enabled Then Enabled = True
    End Sub
    Private Sub frmSubApilado_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The window is placed at the same fixed position every time it loads, whatever position
        ' it had before.
        Top = 24
        Left = 4
        ' Numeric settings are restored before the combo boxes are filled. The parameter fields
        ' therefore already hold their stored values when the method choice enables or disables
        ' them.
        edApiladoHeliconRadio.Value = cfg.SubApiladoRadio1
        edApiladoHeliconSuavizado.Value = cfg.SubApiladoSuavizado1
        edApiladoContraste.Value = cfg.SubApiladoContraste1
        edSubapiladoValor.Value = cfg.SubApilado
        edSubapiladoHeliconRadio.Value = cfg.SubApiladoRadio2
        edSubapiladoHeliconSuavizado.Value = cfg.SubApiladoSuavizado2
        edSolapamientoValor.Value = cfg.SubApiladoSolapamiento
        edSubapiladoContraste.Value = cfg.SubApiladoContraste2

        ' Both lists are cleared first, so a reload after ProgramaApilado has changed does not mix
        ' method names from two programs.
        edApilado.Items.Clear()
        edSubapilado.Items.Clear()
        Select Case ProgramaApilado
            Case ProgramaApilado.Helicon
                edApilado.Items.Add("Helicon Focus - Method A")
                edApilado.Items.Add("Helicon Focus - Method B")
                edApilado.Items.Add("Helicon Focus - Method C")
                edSubapilado.Items.Add("Helicon Focus - Method A")
                edSubapilado.Items.Add("Helicon Focus - Method B")
                edSubapilado.Items.Add("Helicon Focus - Method C")
                ' Setting Text to a stored name that matches an item selects that item. That
                ' raises SelectedIndexChanged, which enables the parameter fields the method uses.
                edApilado.Text = cfg.ApiladoMetodoHelicon
                edSubapilado.Text = cfg.SubApiladoMetodoHelicon
            Case ProgramaApilado.CombineZP
                edApilado.Items.Add("CombineZP - Do Stack")
                edApilado.Items.Add("CombineZP - Do Soft Stack")
                edApilado.Items.Add("CombineZP - Do Weighted Average")
                edApilado.Items.Add("CombineZP - Pyramid Weighted Average")
                edApilado.Items.Add("CombineZP - Pyramid Do Stack")
                edApilado.Items.Add("CombineZP - Pyramoid Maximum Contrast")
                edSubapilado.Items.Add("CombineZP - Do Stack")
                edSubapilado.Items.Add("CombineZP - Do Soft Stack")
                edSubapilado.Items.Add("CombineZP - Do Weighted Average")
                edSubapilado.Items.Add("CombineZP - Pyramid Weighted Average")
                edSubapilado.Items.Add("CombineZP - Pyramid Do Stack")
                edSubapilado.Items.Add("CombineZP - Pyramoid Maximum Contrast")
                edApilado.Text = cfg.ApiladoMetodoCombineZP
                edSubapilado.Text = cfg.SubApiladoMetodoCombineZP
            Case ProgramaApilado.Zerene
                edApilado.Items.Add("Zerene Stacker - Align & Stack All (PMax)")
                edApilado.Items.Add("Zerene Stacker - Align & Stack All (DMap)")
                edSubapilado.Items.Add("Zerene Stacker - Align & Stack All (PMax)")
                edSubapilado.Items.Add("Zerene Stacker - Align & Stack All (DMap)")
                edApilado.Text = cfg.ApiladoMetodoZerene
                edSubapilado.Text = cfg.SubApiladoMetodoZerene
        End Select
    End Sub
#End Region

#Region "Edición de parámetros"
    Private Sub edApilado_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles edApilado.SelectedIndexChanged
        ' Enablement follows which settings each method's command or script reads. Helicon methods
        ' pass radius and smoothing on the command line, and the DMap script fills contrast,
        ' radius and smoothing. Every other method (CombineZP and PMax) reads none of them, so all
        ' three are disabled. Matching is by substring of the displayed text, so an item whose
        ' text lacks "Helicon" or "(DMap)" falls into the last branch.
        If edApilado.Text.IndexOf("Helicon") >= 0 Then
            lbApiladoHeliconRadio.Enabled = True
            edApiladoHeliconRadio.Enabled = True
            lbApiladoHeliconSuavizado.Enabled = True
            edApiladoHeliconSuavizado.Enabled = True
            lbApiladoContraste.Enabled = False
            edApiladoContraste.Enabled = False
        ElseIf edApilado.Text.IndexOf("(DMap)") >= 0 Then
            lbApiladoHeliconRadio.Enabled = True
            edApiladoHeliconRadio.Enabled = True
            lbApiladoHeliconSuavizado.Enabled = True
            edApiladoHeliconSuavizado.Enabled = True
            lbApiladoContraste.Enabled = True
            edApiladoContraste.Enabled = True
        Else
            lbApiladoHeliconRadio.Enabled = False
            edApiladoHeliconRadio.Enabled = False
            lbApiladoHeliconSuavizado.Enabled = False
            edApiladoHeliconSuavizado.Enabled = False
            lbApiladoContraste.Enabled = False
            edApiladoContraste.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Applies the same rules to the sub-stack fields. SubApilado reads these fields for every
    ''' group, while the edApilado fields are read only for the final stack. For DMap, the
    ''' Helicon-named radius and smoothing fields also fill the script's estimation and smoothing
    ''' radius.
    ''' </summary>
    Private Sub edSubapilado_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles edSubapilado.SelectedIndexChanged
        If edSubapilado.Text.IndexOf("Helicon") >= 0 Then
            lbSubapiladoHeliconRadio.Enabled = True
            edSubapiladoHeliconRadio.Enabled = True
            lbSubapiladoHeliconSuavizado.Enabled = True
            edSubapiladoHeliconSuavizado.Enabled = True
            lbSubapiladoContraste.Enabled = False
            edSubapiladoContraste.Enabled = False
        ElseIf edSubapilado.Text.IndexOf("(DMap)") >= 0 Then
            lbSubapiladoHeliconRadio.Enabled = True
            edSubapiladoHeliconRadio.Enabled = True
            lbSubapiladoHeliconSuavizado.Enabled = True
            edSubapiladoHeliconSuavizado.Enabled = True
            lbSubapiladoContraste.Enabled = True
            edSubapiladoContraste.Enabled = True
        Else
            lbSubapiladoHeliconRadio.Enabled = False
            edSubapiladoHeliconRadio.Enabled = False
            lbSubapiladoHeliconSuavizado.Enabled = False
            edSubapiladoHeliconSuavizado.Enabled = False
            lbSubapiladoContraste.Enabled = False
            edSubapiladoContraste.Enabled = False
        End If
    End Sub
#End Region

#Region "Realizar los apilados"
    ''' <summary>
    ''' Only raises the flag; nothing is stopped here. SubApilado sees the flag at its next check,
    ''' after the click has been handled during one of its DoEvents calls. A running external
    ''' program is therefore never interrupted, and the run ends at a check made after that program
    ''' has exited.
    ''' </summary>
    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        bCancelar = True
    End Sub
    ''' <summary>
    ''' Appends one timestamped line to the status box, scrolls to it and pumps messages, so the
    ''' text appears and clicks such as Cancel are handled during a long run. The text keeps growing
    ''' until SubApilado clears it at the start of the next run.
    ''' </summary>
    Private Sub Log(ByVal msg As String)
        Try
            ' The format uses hh, a 12-hour clock, so a message logged at 13:05:07.25 shows as
            ' 01:05:07.25.
            lbEstado.Text = lbEstado.Text & Date.Now.ToString("hh:mm:ss.ff") & " > " & msg & vbNewLine
            lbEstado.SelectionStart = lbEstado.Text.Length
            lbEstado.ScrollToCaret()
            ' Any error while writing or pumping is swallowed, so a logging failure never ends a
            ' stacking run.
            Application.DoEvents()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Waits at least dblMs milliseconds without freezing the window. Each pass pumps messages,
    ''' sleeps 10 ms and pumps again, so the real wait can exceed the request by one pass plus the
    ''' time the handled events take. Because events run inside the wait, a Cancel click can set
    ''' bCancelar here, and SubApilado checks the flag later.
    ''' </summary>
    Public Sub PausaMS(ByVal dblMs As Double)
        Dim time As New Stopwatch
        Dim ms As Double = dblMs
        time.Start()
        ' ElapsedMilliseconds is a whole number compared with a Double. A request of 250.5
        ' therefore waits until 251 ms have passed.
        Do While time.ElapsedMilliseconds < ms
            Application.DoEvents()
            Application.DoEvents()
            Application.DoEvents()
            System.Threading.Thread.Sleep(10)
            Application.DoEvents()
            Application.DoEvents()
            Application.DoEvents()
        Loop
        time.Stop()
    End Sub
    ''' <summary>
    ''' numImagenIni and numImagenFin are inclusive photo numbers. With isResumen set, the crop and
    ''' size choices come from frmRsm instead of frmPrincipal and cfg, and result names carry a
    ''' per-program suffix that goes up after each run. The run writes SubStack files in PathFotos,
    ''' one final file, and a new entry in frmRsm.colApilados.
    ''' </summary>
    Public Sub SubApilado(ByVal numImagenIni As Integer, ByVal numImagenFin As Integer, ByVal isResumen As Boolean)
        Dim tvCmb, msg, Fich1 As String
        Dim imgPre2 As Integer
        Dim numFig As Integer
        Dim LongitudAtt As Integer
        Dim i As Integer
        Dim imgIni As Integer
        Dim imgFin As Integer
        Dim Grupo As Integer
        Dim MayorNumFich As Integer
        Dim imagen As Bitmap
        Dim escala As Double
        Dim g As Graphics
        Dim rectDest As Rectangle
        Dim rectSrc As Rectangle
        Dim bmp As Bitmap
        Dim Origen As String
        Dim WidthRecorte As Integer
        Dim HeightRecorte As Integer
        Dim RecorteBitmap As Bitmap
        Dim Rc As Rectangle
        Dim scaleX, scaleY As Double
        Dim RcBitmap As Bitmap
        Dim RcGraph As Graphics
        Dim ZereneLaunchCmd As String
        Dim ZereneScript As String
        Dim ztk_LaunchCmd As String
        Dim s As String
        Dim Time As New TimeSpan
        Dim tsTotal As New TimeSpan
        Dim Crono As New Stopwatch
        Dim TiempoCam As Integer = frmPrincipal.TiempoCamara(frmPrincipal.TvCmb.Text)
        Dim Comando As String = ""
        Dim FicheroSalida As String = ""
        Dim pathTmp As String = ""
        Dim msgApilado As String = ""
        Dim Img As Integer = 0
        Dim PathEstadoRelativo As String = ""
        Dim pathEstado As String = ""
        Dim arrFicheros() As String
        Dim resumenLB As frmResumen.Apilados
        Dim resumenLB1 As frmResumen.Apilados
        Dim row As System.Windows.Forms.ListViewItem
        Dim valor As String
        Dim num As Integer
        Try
            ' Cleared first, so a Cancel click from an earlier run does not stop this one at its
            ' first check.
            bCancelar = False

            ' Eliminar sub-apilados
            Try
                ' Every SubStack*.jpg in PathFotos is removed, not only this range's. Otherwise
                ' the existence check after each group could accept a file left by an earlier run
                ' with the same start and group numbers. A failed delete ends the deleting
                ' silently, and the run goes on.
                arrFicheros = Directory.GetFiles(cfg.PathFotos, "SubStack*.jpg")
                For Each fich As String In arrFicheros
                    File.Delete(fich)
                Next
            Catch
            End Try

            ' Me.Show below makes a hidden instance visible again for this run, with an empty log,
            ' the progress bar shown and Cancel enabled.
            lbEstado.Text = ""
            BarraProgreso.Visible = True
            btCancelar.Enabled = True
            Me.Show()
            ' Forcing a collection before loading many bitmaps frees memory and any file handles
            ' still held by undisposed images from earlier work.
            GC.Collect()
            GC.WaitForPendingFinalizers()
            ' The count includes both ends: images 12 to 36 give 25.
            LongitudAtt = (numImagenFin - numImagenIni) + 1
            numFig = Int(LongitudAtt / edSubapiladoValor.Value)
            imgPre2 = LongitudAtt - numFig * edSubapiladoValor.Value
            Log(RM.GetString("String12") & " " & RM.GetString("String01") & Format(numImagenIni, "000000") & ".jpg " & RM.GetString("String13") & " " & RM.GetString("String01") & Format(numImagenFin, "000000") & ".jpg")
            imgIni = 0
            imgFin = 0
            Grupo = 1
            i = 1
            ' Worked example of the window. Each group starts at numImagenIni + i - 1 and spans
            ' edSubapiladoValor images. The next start moves on by the size minus the overlap.
            ' With images 1 to 25, size 10 and overlap 6, the step is 4 and the groups are 1-10,
            ' 5-14, 9-18, 13-22 and 17-25. The last one is clamped to numImagenFin, so five
            ' sub-stacks are made. An overlap as large as the group still moves on one image.
            Do While i <= LongitudAtt And Not bCancelar
                '''' APILADO ''''
                ' Apilar imgIni..imgFin
                imgIni = numImagenIni + i - 1
                ' Each group covers edSubapiladoValor consecutive numbers starting at imgIni.
                imgFin = imgIni + edSubapiladoValor.Value - 1
                If imgFin > numImagenFin Then imgFin = numImagenFin
                ' When the clamped group would hold only imgIni, nothing is stacked for it and the
                ' loop stops. Grupo is not increased in that case, so the count after the loop
                ' stays consistent.
                If (imgIni = imgFin) Then Exit Do ' Ya no hay más imágenes
                ' Every group's range is logged with both ends zero-padded to six digits, matching
                ' the photo file names.
                Log(RM.GetString("String185") & " (" & Grupo.ToString & "): " & imgIni.ToString("000000") & " " & RM.GetString("String13") & " " & imgFin.ToString("000000"))

                ''''' CREACIÓN DE STACKS
                ' Crear directorio temporal
                pathTmp = cfg.PathFotos & "\tmp"
                ' The tmp folder is rebuilt for every group, because the external program is given
                ' the whole folder and must see only this group's images. The pauses pump messages
                ' and give the recursive delete time to settle before the same path is created
                ' again.
                If Directory.Exists(pathTmp) Then Directory.Delete(pathTmp, True)
                PausaMS(250)
                Directory.CreateDirectory(pathTmp)
                PausaMS(250)
                ' Logs the start of the copy step for this group.
                Log(RM.GetString("String14"))
                Application.DoEvents()
                'Copiar correlativamente al directorio, el intervalo de imágenes
                For MayorNumFich = imgIni To imgFin
                    ' The copy branch runs when this mode wants no crop. In summary mode the
                    ' frmRsm btRecortarAntes toggle decides; otherwise
                    ' frmPrincipal.RealizarRecorte decides. Every other case goes to the crop
                    ' branch further down, which does not use the output size choice at all.
                    If ((isResumen And Not frmPrincipal.frmRsm.btRecortarAntes.Checked) Or (Not isResumen And Not frmPrincipal.RealizarRecorte)) Then
                        ' No se debe de recortar. Copiar fichero.
                        tvCmb = ""
                        ' The output size choice comes from the summary form's box in summary mode
                        ' and from cfg otherwise.
                        If isResumen Then
                            tvCmb = frmPrincipal.frmRsm.edTamSalida.Text
                        Else
                            tvCmb = cfg.TamSalida
                        End If
                        ' When the size choice equals the String184 resource text, the photo is
                        ' copied unchanged, keeping its String01 name and zero-padded number. Any
                        ' other value is redrawn below; a value that is not 1/2, 1/4 or 1/8 keeps
                        ' the full size and the photo is only re-encoded.
                        If (tvCmb = RM.GetString("String184")) Then
                            File.Copy(cfg.PathFotos & "\" & RM.GetString("String01") & Format(MayorNumFich, "000000") & ".jpg", pathTmp & "\" & RM.GetString("String01") & Format(MayorNumFich, "000000") & ".jpg")
                        Else
                            ' Redimensionar y copiar
                            ' Redimensionar imagen, si fuera necesario
                            ' Generar path y nombre para imagen redimensionada
                            Origen = Path.GetTempPath() & IIf(isResumen, "TmpResumen_", "Tmp_") & RM.GetString("String01") & Format(MayorNumFich, "000000") & ".jpg"
                            ' An old temp copy is removed first, because File.Copy without
                            ' overwrite throws when the target exists. The bitmap is then opened
                            ' from this temp copy, so the lock a file-backed Bitmap holds falls on
                            ' the copy and not on the photo in PathFotos.
                            If File.Exists(Origen) Then File.Delete(Origen)
                            ' Generar imagen redimensionada
                            File.Copy(cfg.PathFotos & "\" & RM.GetString("String01") & Format(MayorNumFich, "000000") & ".jpg", Origen)
                            imagen = New Bitmap(Origen)
                            WidthRecorte = imagen.Width
                            HeightRecorte = imagen.Height
                            Dim wLeft, wTop, recAncho, recAlto As Integer
                            wLeft = 0
                            wTop = 0
                            Dim pos1 As Integer = (imagen.Width - wLeft) / 2
                            Dim pos2 As Integer = (imagen.Height - wTop) / 2
                            ' Dividing assigns a Double to an Integer, which rounds half to even.
                            ' A 4001 x 3001 photo at 1/2 becomes 2000 x 1500, and at 1/4 it
                            ' becomes 1000 x 750.
                            If tvCmb = "1/2" Then
                                WidthRecorte = WidthRecorte / 2
                                HeightRecorte = HeightRecorte / 2
                            ElseIf tvCmb = "1/4" Then
                                WidthRecorte = WidthRecorte / 4
                                HeightRecorte = HeightRecorte / 4
                            ElseIf tvCmb = "1/8" Then
                                WidthRecorte = WidthRecorte / 8
                                HeightRecorte = HeightRecorte / 8
                            End If
                            escala = 0
                            If (imagen.Width > WidthRecorte Or imagen.Height > HeightRecorte) Then
                                If ((HeightRecorte / imagen.Height) < (WidthRecorte / imagen.Width)) Then
                                    escala = IIf(HeightRecorte / imagen.Height > 1, imagen.Height / HeightRecorte, HeightRecorte / imagen.Height)
                                Else
                                    escala = IIf(WidthRecorte / imagen.Width > 1, imagen.Width / WidthRecorte, WidthRecorte / imagen.Width)
                                End If
                            End If
                            ' La imagen se debe de redimensionar
                            recAncho = imagen.Width * escala
                            recAlto = imagen.Height * escala
                            pos1 = (WidthRecorte - recAncho) / 2
                            pos2 = (HeightRecorte - recAlto) / 2
                            ' The whole source image is drawn into the smaller destination
                            ' rectangle, so DrawImage does the scaling. The aspect ratio is kept
                            ' because both sides were divided by the same factor.
                            rectSrc = New Rectangle(0, 0, imagen.Width, imagen.Height)
                            rectDest = New Rectangle(0, 0, WidthRecorte, HeightRecorte)
                            If cfg.InvertirImagenes Then
                                rectSrc.X = imagen.Width - rectSrc.X - rectSrc.Width
                                rectSrc.Y = imagen.Height - rectSrc.Y - rectSrc.Height
                            End If
                            ' The 24-bit RGB target holds no alpha channel, which matches what a
                            ' JPEG can store.
                            bmp = New Bitmap(WidthRecorte, HeightRecorte, Drawing.Imaging.PixelFormat.Format24bppRgb)
                            g = Graphics.FromImage(bmp)
                            g.DrawImage(imagen, rectDest, rectSrc, GraphicsUnit.Pixel)
                            ' The result goes into tmp under the same String01 name and number, so
                            ' the program still sees one file per source photo.
                            frmPrincipal.SaveJpegWithCompressionSetting(bmp, pathTmp & "\" & RM.GetString("String01") & Format(MayorNumFich, "000000") & ".jpg", 100)
                            ' The bitmap, the graphics object and the file-backed source are
                            ' disposed for every image, and a collection is forced, so memory does
                            ' not build up over a long group.
                            bmp.Dispose()
                            g.Dispose()
                            imagen.Dispose()
                            GC.Collect()
                            GC.WaitForPendingFinalizers()
                        End If
                    Else
                        ' Generar path y nombre para imagen recortada
                        Origen = Path.GetTempPath() & IIf(isResumen, "TmpResumen_", "Tmp_") & RM.GetString("String01") & Format(MayorNumFich, "000000") & ".jpg"
                        ' The crop branch also works from a temp copy in the system temp folder.
                        ' The TmpResumen_ and Tmp_ prefixes keep a summary run from colliding with
                        ' a normal run's copies of the same number.
                        If File.Exists(Origen) Then File.Delete(Origen)
                        ' Recortar imagen
                        File.Copy(cfg.PathFotos & "\" & RM.GetString("String01") & Format(MayorNumFich, "000000") & ".jpg", Origen)
                        RecorteBitmap = New Bitmap(Origen)
                        ' Cropping needs a selection of positive size. The target area is the main
                        ' form's size minus fixed amounts. The photo is fitted into that area with
                        ' its aspect ratio kept and is centred there, and RectRecorte is read in
                        ' those fitted coordinates.
                        If (frmPrincipal.RectRecorte.Width > 0 And frmPrincipal.RectRecorte.Height > 0) Then
                            WidthRecorte = frmPrincipal.Width - 441
                            HeightRecorte = frmPrincipal.Height - 106
                            Dim wLeft, wTop, recAncho, recAlto As Integer
                            wLeft = 0
                            wTop = 0
                            Dim pos1 As Integer = (WidthRecorte - wLeft) / 2
                            Dim pos2 As Integer = (HeightRecorte - wTop) / 2
                            ' Si las imágenes son más grandes que el destino, deben de ser reducidas
                            escala = 0
                            ' Only a photo larger than the area in some direction is cropped. One
                            ' that already fits is saved whole by the Else branch.
                            If (RecorteBitmap.Width > WidthRecorte Or RecorteBitmap.Height > HeightRecorte) Then
                                ' The smaller of the two ratios is the fitting scale. With an area
                                ' of 1000 x 800 and a 4000 x 3000 photo, the ratios are 0.2667 for
                                ' height and 0.25 for width. So escala = 0.25, the fitted image is
                                ' 1000 x 750, and it is centred with pos1 = 0 and pos2 = 25.
                                If ((HeightRecorte / RecorteBitmap.Height) < (WidthRecorte / RecorteBitmap.Width)) Then
                                    escala = IIf(HeightRecorte / RecorteBitmap.Height > 1, RecorteBitmap.Height / HeightRecorte, HeightRecorte / RecorteBitmap.Height)
                                Else
                                    escala = IIf(WidthRecorte / RecorteBitmap.Width > 1, RecorteBitmap.Width / WidthRecorte, WidthRecorte / RecorteBitmap.Width)
                                End If
                                ' La imagen se debe de redimensionar
                                recAncho = RecorteBitmap.Width * escala
                                recAlto = RecorteBitmap.Height * escala
                                pos1 = (WidthRecorte - recAncho) / 2
                                pos2 = (HeightRecorte - recAlto) / 2

                                ' Calcular scale de la imagen respecto al scale del RectRecorte
                                scaleX = recAncho / frmPrincipal.RectRecorte.Width
                                scaleY = recAlto / frmPrincipal.RectRecorte.Height
                                Rc = New Rectangle((frmPrincipal.RectRecorte.Left - pos1) / escala, (frmPrincipal.RectRecorte.Top - pos2) / escala, RecorteBitmap.Width / scaleX, RecorteBitmap.Height / scaleY)
                                ' With inverted images the crop rectangle is mirrored in both
                                ' directions. In the example, X becomes 4000 - 400 - 2000 = 1600
                                ' and Y becomes 3000 - 400 - 1500 = 1100.
                                If cfg.InvertirImagenes Then
                                    Rc.X = RecorteBitmap.Width - Rc.X - Rc.Width
                                    Rc.Y = RecorteBitmap.Height - Rc.Y - Rc.Height
                                End If
                                ' The destination bitmap is exactly the size of Rc and is drawn
                                ' from Rc at 1:1, so the saved crop keeps full photo resolution.
                                rectSrc = New Rectangle(0, 0, Rc.Width, Rc.Height)
                                RcBitmap = New Bitmap(rectSrc.Width, rectSrc.Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                                RcGraph = Graphics.FromImage(RcBitmap)
                                RcGraph.DrawImage(RecorteBitmap, rectSrc, Rc, GraphicsUnit.Pixel)

                                frmPrincipal.SaveJpegWithCompressionSetting(RcBitmap, pathTmp & "\" & RM.GetString("String01") & Format(MayorNumFich, "000000") & ".jpg", 100)
                                RcBitmap.Dispose()
                                RcGraph.Dispose()
                                GC.Collect()
                                GC.WaitForPendingFinalizers()
                            Else
                                ' The photo already fits the area, so it is saved without any
                                ' cropping.
                                frmPrincipal.SaveJpegWithCompressionSetting(RecorteBitmap, pathTmp & "\" & RM.GetString("String01") & Format(MayorNumFich, "000000") & ".jpg", 100)
                            End If
                            RecorteBitmap.Dispose()
                            GC.Collect()
                            GC.WaitForPendingFinalizers()
                        End If
                    End If
                    ' Checked after each image. The flag can only have changed during the DoEvents
                    ' and PausaMS calls, so a cancel ends the run between images and leaves tmp
                    ' partly filled.
                    If bCancelar Then
                        Me.Hide()
                        Exit Sub
                    End If
                    ' Refreshes the bar and pumps messages once per copied image, which is also
                    ' when a Cancel click gets handled.
                    BarraProgreso.Refresh()
                    Application.DoEvents()
                Next
                ' The stopwatch starts after the copies, so the logged time covers the licence
                ' check and the stacking, not the preparation.
                Crono = New Stopwatch
                Crono.Start()

                Log(RM.GetString("String185") & ": " & edSubapilado.Text & ". " & RM.GetString("String16"))
                Application.DoEvents()
                GC.Collect()
                GC.WaitForPendingFinalizers()
                ' The licence is checked before every group's external run. Any reply other than
                ' the exact text "Licencia correcta" shows the licence form modally, closes this
                ' form and ends the run.
                msg = Lic.VerificaLicencia(cfg.mLicencia, cfg.NumSerie)
                If msg <> "Licencia correcta" Then
                    frmPrincipal.frmLic.ShowDialog()
                    ' Me.Close raises FormClosing, whose rules decide whether the form is hidden
                    ' and whether settings are saved.
                    Me.Close()
                    Exit Sub
                End If
                ' The text must exactly equal an item string added in Load. These cases, and those
                ' of the final stage, repeat those strings, so renaming an item in Load needs the
                ' same change in all three places.
                Select Case edSubapilado.Text
                    ' Realizar apilados a partir de directorio temporal.
                    Case "Helicon Focus - Method A", _
                        "Helicon Focus - Method B", _
                        "Helicon Focus - Method C"
                        Comando = ""
                        ' Output name example: numImagenIni 12 and group 3 give
                        ' SubStack000012_000003.jpg in PathFotos. The start-of-run delete pattern
                        ' SubStack*.jpg covers these files.
                        FicheroSalida = cfg.PathFotos & "\" & "SubStack" & Format(numImagenIni, "000000") & "_" & Format(Grupo, "000000") & ".jpg"
                        ' Methods A, B and C differ only in the -mp value 0, 1 or 2. The -rp and
                        ' -sp options take the sub-stack radius and smoothing fields, and the
                        ' whole tmp folder is the input.
                        Select Case edSubapilado.Text
                            Case "Helicon Focus - Method A"
                                Comando = """" & cfg.HeliconDir & "\HeliconFocus.exe" & """" & " """ & pathTmp & """ -silent -mp:0 -rp:" & edSubapiladoHeliconRadio.Value.ToString & " -sp:" & edSubapiladoHeliconSuavizado.Value.ToString & " -save:""" & FicheroSalida & """ -j:12"
                            Case "Helicon Focus - Method B"
                                Comando = """" & cfg.HeliconDir & "\HeliconFocus.exe" & """" & " """ & pathTmp & """ -silent -mp:1 -rp:" & edSubapiladoHeliconRadio.Value.ToString & " -sp:" & edSubapiladoHeliconSuavizado.Value.ToString & " -save:""" & FicheroSalida & """ -j:12"
                            Case "Helicon Focus - Method C"
                                Comando = """" & cfg.HeliconDir & "\HeliconFocus.exe" & """" & " """ & pathTmp & """ -silent -mp:2 -rp:" & edSubapiladoHeliconRadio.Value.ToString & " -sp:" & edSubapiladoHeliconSuavizado.Value.ToString & " -save:""" & FicheroSalida & """ -j:12"
                        End Select
                        If bCancelar Then
                            Me.Hide()
                            Exit Sub
                        End If
                        ' Shell with Wait set to True blocks until the program exits and pumps no
                        ' messages. The window does not repaint meanwhile, and a Cancel click is
                        ' handled only at the next DoEvents.
                        Shell(Comando, AppWinStyle.MinimizedNoFocus, True)
                        ' Img records which program made the sub-stacks; the final stage picks its
                        ' program from it.
                        Img = ProgramaApilado.Helicon
                        If bCancelar Then
                            Me.Hide()
                            Exit Sub
                        End If
                    Case "CombineZP - Do Stack", _
                        "CombineZP - Do Soft Stack", _
                        "CombineZP - Do Weighted Average", _
                        "CombineZP - Pyramid Weighted Average", _
                        "CombineZP - Pyramid Do Stack", _
                        "CombineZP - Pyramoid Maximum Contrast"
                        Comando = ""
                        FicheroSalida = cfg.PathFotos & "\" & "SubStack" & Format(numImagenIni, "000000") & "_" & Format(Grupo, "000000") & ".jpg"
                        ' Each CombineZP method passes its own name, quoted, as the argument
                        ' between the tmp folder and the output file; -c and -q are passed the
                        ' same way for every method.
                        Select Case edSubapilado.Text
                            Case "CombineZP - Do Stack"
                                Comando = """" & cfg.CombineZPDir & "\CombineZP.exe" & """" & " """ & pathTmp & """ ""Do Stack"" """ & FicheroSalida & """ -c -q"
                            Case "CombineZP - Do Soft Stack"
                                Comando = """" & cfg.CombineZPDir & "\CombineZP.exe" & """" & " """ & pathTmp & """ ""Do Soft Stack"" """ & FicheroSalida & """ -c -q"
                            Case "CombineZP - Do Weighted Average"
                                Comando = """" & cfg.CombineZPDir & "\CombineZP.exe" & """" & " """ & pathTmp & """ ""Do Weighted Average"" """ & FicheroSalida & """ -c -q"
                            Case "CombineZP - Pyramid Weighted Average"
                                Comando = """" & cfg.CombineZPDir & "\CombineZP.exe" & """" & " """ & pathTmp & """ ""Pyramid Weighted Average"" """ & FicheroSalida & """ -c -q"
                            Case "CombineZP - Pyramid Do Stack"
                                Comando = """" & cfg.CombineZPDir & "\CombineZP.exe" & """" & " """ & pathTmp & """ ""Pyramid Do Stack"" """ & FicheroSalida & """ -c -q"
                            Case "CombineZP - Pyramoid Maximum Contrast"
                                Comando = """" & cfg.CombineZPDir & "\CombineZP.exe" & """" & " """ & pathTmp & """ ""Pyramoid Maximum Contrast"" """ & FicheroSalida & """ -c -q"
                        End Select
                        If bCancelar Then
                            Me.Hide()
                            Exit Sub
                        End If
                        ' Like the Helicon case, this waits until the program exits before the
                        ' flag is checked again.
                        Shell(Comando, AppWinStyle.MinimizedNoFocus, True)
                        Img = ProgramaApilado.CombineZP
                        If bCancelar Then
                            Me.Hide()
                            Exit Sub
                        End If
                    Case "Zerene Stacker - Align & Stack All (PMax)", _
                        "Zerene Stacker - Align & Stack All (DMap)"
                        ' Zerene Stacker
                        FicheroSalida = cfg.PathFotos & "\" & "SubStack" & Format(numImagenIni, "000000") & "_" & Format(Grupo, "000000") & ".jpg"
                        ' The command that starts the program is read from a launch file under the
                        ' user's application-data folder. All its lines are joined with nothing
                        ' between them. A missing file raises an exception that the outer Catch
                        ' reports.
                        ztk_LaunchCmd = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\ZereneStacker\zerenstk.launchcmd"
                        ZereneLaunchCmd = ""
                        Using fLaunchCmd As StreamReader = File.OpenText(ztk_LaunchCmd)
                            Do
                                s = fLaunchCmd.ReadLine()
                                If Not s Is Nothing Then ZereneLaunchCmd = ZereneLaunchCmd & s
                            Loop While Not s Is Nothing
                        End Using
                        ' The launch text is cut just after the end of the class name searched
                        ' for; that name is 39 characters long, hence the + 39. Anything after it
                        ' in the launch file is dropped. Batch options are then appended, with the
                        ' script in the temp folder and tmp as the input folder.
                        Comando = ZereneLaunchCmd.Substring(0, ZereneLaunchCmd.IndexOf("com.zerenesystems.stacker.gui.MainFrame") + 39) & " -noSplashScreen -exitOnBatchScriptCompletion -runMinimized -batchScript """ & Path.GetTempPath() & "ZereneStacker.xml""" & " """ & pathTmp & """"
                        ' Fich1 is the output name without extension and goes into the script as
                        ' the naming template. The check after the run expects Fich1 plus .jpg in
                        ' PathFotos.
                        Fich1 = "SubStack" & Format(numImagenIni, "000000") & "_" & Format(Grupo, "000000")
                        Try
                            ' The old script is deleted before writing because the script is
                            ' written with File.AppendAllText; a failed delete is ignored.
                            File.Delete(Path.GetTempPath() & "ZereneStacker.xml")
                            PausaMS(100)
                        Catch
                        End Try
                        Select Case edSubapilado.Text
                            Case "Zerene Stacker - Align & Stack All (PMax)"
                                ' The template's eight-digit placeholders are replaced before
                                ' writing. 11111111 takes the task code (1 here and 2 for DMap),
                                ' 22222222 takes PathFotos escaped for an XML attribute, and
                                ' 33333333 takes Fich1. The DMap template adds 44444444, 55555555
                                ' and 66666666 for contrast, radius and smoothing.
                                ZereneScript = "<?xml version=""1.0"" encoding=""UTF-8""?>" & vbCrLf & _
                                    "<ZereneStackerBatchScript>" & vbCrLf & _
                                    "  <BatchQueue>" & vbCrLf & _
                                    "    <Batches length=""1"">" & vbCrLf & _
                                    "      <Batch>" & vbCrLf & _
                                    "        <Sources length=""1"">" & vbCrLf & _
                                    "          <Source value=""%CurrentProject%"" />" & vbCrLf & _
                                    "        </Sources>" & vbCrLf & _
                                    "        <ProjectDispositionCode value=""101"" />" & vbCrLf & _
                                    "        <Tasks length=""1"">" & vbCrLf & _
                                    "          <Task>" & vbCrLf & _
                                    "            <OutputImageDispositionCode value=""5"" />" & vbCrLf & _
                                    "            <OutputImagesDesignatedFolder value=""22222222"" />" & vbCrLf & _
                                    "            <Preferences>" & vbCrLf & _
                                    "              <OutputImageNaming.Template value=""33333333"" />" & vbCrLf & _
                                    "            </Preferences>" & vbCrLf & _
                                    "            <TaskIndicatorCode value=""11111111"" />" & vbCrLf & _
                                    "          </Task>" & vbCrLf & _
                                    "        </Tasks>" & vbCrLf & _
                                    "      </Batch>" & vbCrLf & _
                                    "    </Batches>" & vbCrLf & _
                                    "  </BatchQueue>" & vbCrLf & _
                                    "</ZereneStackerBatchScript>" & vbCrLf
                                File.AppendAllText(Path.GetTempPath() & "ZereneStacker.xml", ZereneScript.Replace("11111111", "1").Replace("22222222", Security.SecurityElement.Escape(cfg.PathFotos)).Replace("33333333", Fich1))
                            Case "Zerene Stacker - Align & Stack All (DMap)"
                                ZereneScript = "<?xml version=""1.0"" encoding=""UTF-8""?>" & vbCrLf & _
                                    "<ZereneStackerBatchScript>" & vbCrLf & _
                                    "  <BatchQueue>" & vbCrLf & _
                                    "    <Batches length=""1"">" & vbCrLf & _
                                    "      <Batch>" & vbCrLf & _
                                    "        <Sources length=""1"">" & vbCrLf & _
                                    "          <Source value=""%CurrentProject%"" />" & vbCrLf & _
                                    "        </Sources>" & vbCrLf & _
                                    "        <ProjectDispositionCode value=""101"" />" & vbCrLf & _
                                    "        <Tasks length=""1"">" & vbCrLf & _
                                    "          <Task>" & vbCrLf & _
                                    "            <OutputImageDispositionCode value=""5"" />" & vbCrLf & _
                                    "            <OutputImagesDesignatedFolder value=""22222222"" />" & vbCrLf & _
                                    "            <Preferences>" & vbCrLf & _
                                    "              <OutputImageNaming.Template value=""33333333"" />" & vbCrLf & _
                                    "              <DepthMapControl.UseFixedContrastThresholdPercentile value=""true"" />" & vbCrLf & _
                                    "              <DepthMapControl.ContrastThresholdPercentile value=""44444444"" />" & vbCrLf & _
                                    "              <DepthMapControl.UseFixedContrastThresholdLevel value=""false"" />" & vbCrLf & _
                                    "              <DepthMapControl.ContrastThresholdLevel value=""0.0"" />" & vbCrLf & _
                                    "              <DepthMapControl.EstimationRadius value=""55555555"" />" & vbCrLf & _
                                    "              <DepthMapControl.SmoothingRadius value=""66666666"" />" & vbCrLf & _
                                    "            </Preferences>" & vbCrLf & _
                                    "            <TaskIndicatorCode value=""11111111"" />" & vbCrLf & _
                                    "          </Task>" & vbCrLf & _
                                    "        </Tasks>" & vbCrLf & _
                                    "      </Batch>" & vbCrLf & _
                                    "    </Batches>" & vbCrLf & _
                                    "  </BatchQueue>" & vbCrLf & _
                                    "</ZereneStackerBatchScript>" & vbCrLf
                                ZereneScript = ZereneScript.Replace("11111111", "2").Replace("22222222", Security.SecurityElement.Escape(cfg.PathFotos)).Replace("33333333", Fich1)
                                ' The DMap sub-stack reads the sub-stack contrast, radius and
                                ' smoothing fields, the same three that
                                ' edSubapilado_SelectedIndexChanged enables for DMap.
                                ZereneScript = ZereneScript.Replace("44444444", edSubapiladoContraste.Value.ToString).Replace("55555555", edSubapiladoHeliconRadio.Value.ToString).Replace("66666666", edSubapiladoHeliconSuavizado.Value.ToString)
                                File.AppendAllText(Path.GetTempPath() & "ZereneStacker.xml", ZereneScript)
                        End Select
                        ' A short pause that pumps messages after the script is written and before
                        ' the program that reads it is started.
                        PausaMS(100)
                        If bCancelar Then
                            Me.Hide()
                            Exit Sub
                        End If

                        Shell(Comando, AppWinStyle.MinimizedNoFocus, True)

                        FicheroSalida = cfg.PathFotos & "\" & "SubStack" & Format(numImagenIni, "000000") & "_" & Format(Grupo, "000000") & ".jpg"
                        msgApilado = RM.GetString("String21") & " " & frmConfiguracion.edZereneMetodo.Text
                        Img = ProgramaApilado.Zerene
                        If bCancelar Then
                            Me.Hide()
                            Exit Sub
                        End If
                End Select

                ' Each group must leave its SubStack file. If the file is missing, a message is
                ' shown and the run stops, keeping earlier SubStack files and the tmp folder. The
                ' delete at the start of the run means a file found here was written during this
                ' run.
                If Not File.Exists(FicheroSalida) Then
                    BarraProgreso.Visible = False
                    MessageBox.Show(RM.GetString("String22"))
                    Exit Sub
                End If
                Crono.Stop()
                Time = Crono.Elapsed
                ' Time.Milliseconds \ 10 gives hundredths of a second, so 62341 ms prints as
                ' 00:01:02.34.
                Log(RM.GetString("String30") & " " & String.Format("{0:00}:{1:00}:{2:00}.{3:00}", Time.Hours, Time.Minutes, Time.Seconds, Time.Milliseconds \ 10))
                ''''' FIN CREACIÓN DE STACKS
                i = i + Math.Max(edSubapiladoValor.Value - edSolapamientoValor.Value, 1)
                ' Grupo counts the next group to make, so after the loop it is one more than the
                ' number of SubStack files written.
                Grupo = Grupo + 1
                ' tsTotal adds up each group's stacking time; preparation and copying are not in
                ' it.
                tsTotal = tsTotal + Time
                '''' FIN DE APILADO
                If imgFin = numImagenFin Then Exit Do
            Loop
            ' A cancel that ended the loop early leaves the range unfinished.
            If bCancelar Then
                Me.Hide()
                Exit Sub
            End If
            ' Grupo now equals the number of sub-stacks made, since both loop exits leave it one
            ' too high before this line.
            Grupo = Grupo - 1

            ' The final stage is timed on its own and added to tsTotal afterwards.
            Crono = New Stopwatch
            Crono.Start()
            Log(RM.GetString("String28") & " 000001 " & RM.GetString("String13") & " " & Grupo.ToString("000000"))
            ' With a single group there is nothing to combine, so that sub-stack is copied under
            ' the final name instead of being stacked again.
            If Grupo = 1 Then
                ' Img records which program produced the sub-stacks, as a ProgramaApilado value.
                ' The final file letter and program follow this value, and edApilado.Text
                ' only picks the method inside it. That holds because Load fills both combo boxes
                ' from the same program.
                Select Case Img
                    Case ProgramaApilado.Helicon
                        ' Helicon
                        If Not isResumen Then
                            ' Final names are the String02 prefix, a letter per program (H, C or
                            ' Z) and the six-digit start number. Start 12 in the Helicon case ends
                            ' in H000012.jpg. In summary mode the program's current suffix is
                            ' added after an underscore, for example H000012_3.jpg.
                            FicheroSalida = cfg.PathFotos & "\" & RM.GetString("String02") & "H" & Format(numImagenIni, "000000") & ".jpg"
                        Else
                            FicheroSalida = cfg.PathFotos & "\" & RM.GetString("String02") & "H" & Format(numImagenIni, "000000") & "_" & frmPrincipal.frmRsm.sufijoApiladoHelicon & ".jpg"
                        End If
                        msgApilado = RM.GetString("String17") & " " & RM.GetString("String185")
                    Case ProgramaApilado.CombineZP
                        ' CombineZP
                        If Not isResumen Then
                            FicheroSalida = cfg.PathFotos & "\" & RM.GetString("String02") & "C" & Format(numImagenIni, "000000") & ".jpg"
                        Else
                            FicheroSalida = cfg.PathFotos & "\" & RM.GetString("String02") & "C" & Format(numImagenIni, "000000") & "_" & frmPrincipal.frmRsm.sufijoApiladoCombineZP & ".jpg"
                        End If
                        msgApilado = RM.GetString("String20") & " " & RM.GetString("String185")
                    Case ProgramaApilado.Zerene
                        ' Zerene
                        If Not isResumen Then
                            FicheroSalida = cfg.PathFotos & "\" & RM.GetString("String02") & "Z" & Format(numImagenIni, "000000") & ".jpg"
                        Else
                            FicheroSalida = cfg.PathFotos & "\" & RM.GetString("String02") & "Z" & Format(numImagenIni, "000000") & "_" & frmPrincipal.frmRsm.sufijoApiladoZerene & ".jpg"
                        End If
                        msgApilado = RM.GetString("String21") & " " & RM.GetString("String185")
                End Select
                ' An existing final file is removed first, because File.Copy without overwrite
                ' throws when the target exists.
                If File.Exists(FicheroSalida) Then
                    File.Delete(FicheroSalida)
                    PausaMS(100)
                End If
                ' The source is group 1 of this start number, the only sub-stack made in this
                ' branch.
                File.Copy(cfg.PathFotos & "\" & "SubStack" & numImagenIni.ToString("000000") & "_" & 1.ToString("000000") & ".jpg", FicheroSalida)
            Else
                ' The tmp folder is rebuilt to hold only this run's SubStack files, which become
                ' the inputs of the final stack.
                pathTmp = cfg.PathFotos & "\tmp"
                If Directory.Exists(pathTmp) Then Directory.Delete(pathTmp, True)
                PausaMS(250)
                Directory.CreateDirectory(pathTmp)
                PausaMS(250)
                Log(RM.GetString("String14"))
                Application.DoEvents()
                For i = 1 To Grupo
                    ' Only groups 1 to Grupo of this start number are copied, so SubStack files
                    ' for other ranges are left out. The names keep their zero-padded group
                    ' numbers, so name order follows group order.
                    File.Copy(cfg.PathFotos & "\" & "SubStack" & numImagenIni.ToString("000000") & "_" & i.ToString("000000") & ".jpg", pathTmp & "\" & "SubStack" & numImagenIni.ToString("000000") & "_" & i.ToString("000000") & ".jpg")
                    If bCancelar Then
                        Me.Hide()
                        Exit Sub
                    End If
                    BarraProgreso.Refresh()
                    ' Each copy is followed by a 60 ms pause that pumps messages, which keeps the
                    ' window responsive and lets Cancel be noticed between copies.
                    PausaMS(60)
                Next
                ' Logs the chosen final method before the program is started.
                Log(RM.GetString("String28") & " " & edApilado.Text & ". " & RM.GetString("String16"))
                Application.DoEvents()
                GC.Collect()
                GC.WaitForPendingFinalizers()

                ' The final program comes from Img, not from edApilado. edApilado.Text only picks
                ' the method within that program, so it has to be one of the same program's items.
                Select Case Img
                    Case ProgramaApilado.Helicon
                        Comando = ""
                        If Not isResumen Then
                            FicheroSalida = cfg.PathFotos & "\" & RM.GetString("String02") & "H" & Format(numImagenIni, "000000") & ".jpg"
                        Else
                            FicheroSalida = cfg.PathFotos & "\" & RM.GetString("String02") & "H" & Format(numImagenIni, "000000") & "_" & frmPrincipal.frmRsm.sufijoApiladoHelicon & ".jpg"
                        End If
                        ' The final stack reads the edApilado radius and smoothing fields, not the
                        ' sub-stack ones.
                        Select Case edApilado.Text
                            Case "Helicon Focus - Method A"
                                Comando = """" & cfg.HeliconDir & "\HeliconFocus.exe" & """" & " """ & pathTmp & """ -silent -mp:0 -rp:" & edApiladoHeliconRadio.Value.ToString & " -sp:" & edApiladoHeliconSuavizado.Value.ToString & " -save:""" & FicheroSalida & """ -j:12"
                            Case "Helicon Focus - Method B"
                                Comando = """" & cfg.HeliconDir & "\HeliconFocus.exe" & """" & " """ & pathTmp & """ -silent -mp:1 -rp:" & edApiladoHeliconRadio.Value.ToString & " -sp:" & edApiladoHeliconSuavizado.Value.ToString & " -save:""" & FicheroSalida & """ -j:12"
                            Case "Helicon Focus - Method C"
                                Comando = """" & cfg.HeliconDir & "\HeliconFocus.exe" & """" & " """ & pathTmp & """ -silent -mp:2 -rp:" & edApiladoHeliconRadio.Value.ToString & " -sp:" & edApiladoHeliconSuavizado.Value.ToString & " -save:""" & FicheroSalida & """ -j:12"
                        End Select
                        If bCancelar Then
                            Me.Hide()
                            Exit Sub
                        End If
                        ' A final file left by an earlier run must not pass for this one.
                        File.Delete(FicheroSalida)
                        ' Blocks until the program exits, as in the group loop.
                        Shell(Comando, AppWinStyle.MinimizedNoFocus, True)
                        msgApilado = RM.GetString("String17") & " " & RM.GetString("String185")
                        If bCancelar Then
                            Me.Hide()
                            Exit Sub
                        End If
                    Case ProgramaApilado.CombineZP
                        Comando = ""
                        If Not isResumen Then
                            FicheroSalida = cfg.PathFotos & "\" & RM.GetString("String02") & "C" & Format(numImagenIni, "000000") & ".jpg"
                        Else
                            FicheroSalida = cfg.PathFotos & "\" & RM.GetString("String02") & "C" & Format(numImagenIni, "000000") & "_" & frmPrincipal.frmRsm.sufijoApiladoCombineZP & ".jpg"
                        End If
                        ' The same six CombineZP method strings as the group stage, applied to the
                        ' final method choice.
                        Select Case edApilado.Text
                            Case "CombineZP - Do Stack"
                                Comando = """" & cfg.CombineZPDir & "\CombineZP.exe" & """" & " """ & pathTmp & """ ""Do Stack"" """ & FicheroSalida & """ -c -q"
                            Case "CombineZP - Do Soft Stack"
                                Comando = """" & cfg.CombineZPDir & "\CombineZP.exe" & """" & " """ & pathTmp & """ ""Do Soft Stack"" """ & FicheroSalida & """ -c -q"
                            Case "CombineZP - Do Weighted Average"
                                Comando = """" & cfg.CombineZPDir & "\CombineZP.exe" & """" & " """ & pathTmp & """ ""Do Weighted Average"" """ & FicheroSalida & """ -c -q"
                            Case "CombineZP - Pyramid Weighted Average"
                                Comando = """" & cfg.CombineZPDir & "\CombineZP.exe" & """" & " """ & pathTmp & """ ""Pyramid Weighted Average"" """ & FicheroSalida & """ -c -q"
                            Case "CombineZP - Pyramid Do Stack"
                                Comando = """" & cfg.CombineZPDir & "\CombineZP.exe" & """" & " """ & pathTmp & """ ""Pyramid Do Stack"" """ & FicheroSalida & """ -c -q"
                            Case "CombineZP - Pyramoid Maximum Contrast"
                                Comando = """" & cfg.CombineZPDir & "\CombineZP.exe" & """" & " """ & pathTmp & """ ""Pyramoid Maximum Contrast"" """ & FicheroSalida & """ -c -q"
                        End Select
                        If bCancelar Then
                            Me.Hide()
                            Exit Sub
                        End If
                        ' A final file left by an earlier run must not pass for this one.
                        File.Delete(FicheroSalida)
                        Shell(Comando, AppWinStyle.MinimizedNoFocus, True)
                        msgApilado = RM.GetString("String20") & " " & RM.GetString("String185")
                        If bCancelar Then
                            Me.Hide()
                            Exit Sub
                        End If
                    Case ProgramaApilado.Zerene
                        If Not isResumen Then
                            FicheroSalida = cfg.PathFotos & "\" & RM.GetString("String02") & "Z" & Format(numImagenIni, "000000") & ".jpg"
                        Else
                            FicheroSalida = cfg.PathFotos & "\" & RM.GetString("String02") & "Z" & Format(numImagenIni, "000000") & "_" & frmPrincipal.frmRsm.sufijoApiladoZerene & ".jpg"
                        End If
                        ZereneLaunchCmd = ""
                        ztk_LaunchCmd = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\ZereneStacker\zerenstk.launchcmd"
                        ' Reads the launch file and cuts the command exactly as in the group loop;
                        ' the input folder is now the tmp folder holding the SubStack files.
                        Using fLaunchCmd As StreamReader = File.OpenText(ztk_LaunchCmd)
                            Do
                                s = fLaunchCmd.ReadLine()
                                If Not s Is Nothing Then ZereneLaunchCmd = ZereneLaunchCmd & s
                            Loop While Not s Is Nothing
                        End Using
                        Comando = ZereneLaunchCmd.Substring(0, ZereneLaunchCmd.IndexOf("com.zerenesystems.stacker.gui.MainFrame") + 39) & " -noSplashScreen -exitOnBatchScriptCompletion -runMinimized -batchScript """ & Path.GetTempPath() & "ZereneStacker.xml""" & " """ & pathTmp & """"
                        ' Here Fich1 is the final name without .jpg, with the summary suffix when
                        ' isResumen is set, so it matches FicheroSalida built above.
                        If Not isResumen Then
                            Fich1 = RM.GetString("String02") & "Z" & Format(numImagenIni, "000000")
                        Else
                            Fich1 = RM.GetString("String02") & "Z" & Format(numImagenIni, "000000") & "_" & frmPrincipal.frmRsm.sufijoApiladoZerene
                        End If
                        Try
                            File.Delete(Path.GetTempPath() & "ZereneStacker.xml")
                            PausaMS(100)
                        Catch
                        End Try
                        Select Case edApilado.Text
                            Case "Zerene Stacker - Align & Stack All (PMax)"
                                ZereneScript = "<?xml version=""1.0"" encoding=""UTF-8""?>" & vbCrLf & _
                                    "<ZereneStackerBatchScript>" & vbCrLf & _
                                    "  <BatchQueue>" & vbCrLf & _
                                    "    <Batches length=""1"">" & vbCrLf & _
                                    "      <Batch>" & vbCrLf & _
                                    "        <Sources length=""1"">" & vbCrLf & _
                                    "          <Source value=""%CurrentProject%"" />" & vbCrLf & _
                                    "        </Sources>" & vbCrLf & _
                                    "        <ProjectDispositionCode value=""101"" />" & vbCrLf & _
                                    "        <Tasks length=""1"">" & vbCrLf & _
                                    "          <Task>" & vbCrLf & _
                                    "            <OutputImageDispositionCode value=""5"" />" & vbCrLf & _
                                    "            <OutputImagesDesignatedFolder value=""22222222"" />" & vbCrLf & _
                                    "            <Preferences>" & vbCrLf & _
                                    "              <OutputImageNaming.Template value=""33333333"" />" & vbCrLf & _
                                    "            </Preferences>" & vbCrLf & _
                                    "            <TaskIndicatorCode value=""11111111"" />" & vbCrLf & _
                                    "          </Task>" & vbCrLf & _
                                    "        </Tasks>" & vbCrLf & _
                                    "      </Batch>" & vbCrLf & _
                                    "    </Batches>" & vbCrLf & _
                                    "  </BatchQueue>" & vbCrLf & _
                                    "</ZereneStackerBatchScript>" & vbCrLf
                                File.AppendAllText(Path.GetTempPath() & "ZereneStacker.xml", ZereneScript.Replace("11111111", "1").Replace("22222222", Security.SecurityElement.Escape(cfg.PathFotos)).Replace("33333333", Fich1))
                            Case "Zerene Stacker - Align & Stack All (DMap)"
                                ZereneScript = "<?xml version=""1.0"" encoding=""UTF-8""?>" & vbCrLf & _
                                    "<ZereneStackerBatchScript>" & vbCrLf & _
                                    "  <BatchQueue>" & vbCrLf & _
                                    "    <Batches length=""1"">" & vbCrLf & _
                                    "      <Batch>" & vbCrLf & _
                                    "        <Sources length=""1"">" & vbCrLf & _
                                    "          <Source value=""%CurrentProject%"" />" & vbCrLf & _
                                    "        </Sources>" & vbCrLf & _
                                    "        <ProjectDispositionCode value=""101"" />" & vbCrLf & _
                                    "        <Tasks length=""1"">" & vbCrLf & _
                                    "          <Task>" & vbCrLf & _
                                    "            <OutputImageDispositionCode value=""5"" />" & vbCrLf & _
                                    "            <OutputImagesDesignatedFolder value=""22222222"" />" & vbCrLf & _
                                    "            <Preferences>" & vbCrLf & _
                                    "              <OutputImageNaming.Template value=""33333333"" />" & vbCrLf & _
                                    "              <DepthMapControl.UseFixedContrastThresholdPercentile value=""true"" />" & vbCrLf & _
                                    "              <DepthMapControl.ContrastThresholdPercentile value=""44444444"" />" & vbCrLf & _
                                    "              <DepthMapControl.UseFixedContrastThresholdLevel value=""false"" />" & vbCrLf & _
                                    "              <DepthMapControl.ContrastThresholdLevel value=""0.0"" />" & vbCrLf & _
                                    "              <DepthMapControl.EstimationRadius value=""55555555"" />" & vbCrLf & _
                                    "              <DepthMapControl.SmoothingRadius value=""66666666"" />" & vbCrLf & _
                                    "            </Preferences>" & vbCrLf & _
                                    "            <TaskIndicatorCode value=""11111111"" />" & vbCrLf & _
                                    "          </Task>" & vbCrLf & _
                                    "        </Tasks>" & vbCrLf & _
                                    "      </Batch>" & vbCrLf & _
                                    "    </Batches>" & vbCrLf & _
                                    "  </BatchQueue>" & vbCrLf & _
                                    "</ZereneStackerBatchScript>" & vbCrLf
                                ZereneScript = ZereneScript.Replace("11111111", "2").Replace("22222222", Security.SecurityElement.Escape(cfg.PathFotos)).Replace("33333333", Fich1)
                                ' The DMap final stack takes contrast, radius and smoothing from
                                ' the edApilado fields.
                                ZereneScript = ZereneScript.Replace("44444444", edApiladoContraste.Value.ToString).Replace("55555555", edApiladoHeliconRadio.Value.ToString).Replace("66666666", edApiladoHeliconSuavizado.Value.ToString)
                                File.AppendAllText(Path.GetTempPath() & "ZereneStacker.xml", ZereneScript)
                        End Select
                        If bCancelar Then
                            Me.Hide()
                            Exit Sub
                        End If
                        ' A final file left by an earlier run must not pass for this one.
                        File.Delete(FicheroSalida)
                        Shell(Comando, AppWinStyle.MinimizedNoFocus, True)
                        ' The script is removed after the final run. During the group loop a
                        ' script was only replaced by the delete before each write.
                        File.Delete(Path.GetTempPath() & "ZereneStacker.xml")
                        If Not isResumen Then
                            FicheroSalida = cfg.PathFotos & "\" & RM.GetString("String02") & "Z" & Format(numImagenIni, "000000") & ".jpg"
                        Else
                            FicheroSalida = cfg.PathFotos & "\" & RM.GetString("String02") & "Z" & Format(numImagenIni, "000000") & "_" & frmPrincipal.frmRsm.sufijoApiladoZerene & ".jpg"
                        End If
                        msgApilado = RM.GetString("String21") & " " & RM.GetString("String185")
                        If bCancelar Then
                            Me.Hide()
                            Exit Sub
                        End If
                End Select
            End If

            ' The final file must exist. It was deleted just before its program ran, or copied
            ' fresh in the single-group case, so finding it here means this run produced it.
            If Not File.Exists(FicheroSalida) Then
                BarraProgreso.Visible = False
                MessageBox.Show(RM.GetString("String22"))
                Exit Sub
            End If

            ' Parar el cronómetro
            Crono.Stop()
            Time = Crono.Elapsed
            ' The first line logs the final stage alone. The second logs tsTotal, the sum of every
            ' group's stacking time plus the final stage.
            Log(RM.GetString("String30") & " " & String.Format("{0:00}:{1:00}:{2:00}.{3:00}", Time.Hours, Time.Minutes, Time.Seconds, Time.Milliseconds \ 10))
            tsTotal = tsTotal + Time
            Log(RM.GetString("String30") & " " & String.Format("{0:00}:{1:00}:{2:00}.{3:00}", tsTotal.Hours, tsTotal.Minutes, tsTotal.Seconds, tsTotal.Milliseconds \ 10))
            BarraProgreso.Visible = False
            btCancelar.Enabled = False
            ' Hidden before the summary entry is built; the instance stays alive for the next run.
            Me.Hide()

            ' Eight labels, String23 to String30, each followed by a space and a line break.
            ' pathEstado below holds eight values in the same order, one per line.
            PathEstadoRelativo = "" & RM.GetString("String23") & " " & vbCrLf & "" & RM.GetString("String24") & " " & vbCrLf & "" & RM.GetString("String25") & " " & vbCrLf & "" & RM.GetString("String26") & " " & vbCrLf & "" & RM.GetString("String27") & " " & vbCrLf & "" & RM.GetString("String28") & " " & vbCrLf & "" & RM.GetString("String29") & " " & vbCrLf & "" & RM.GetString("String30") & " "
            Select Case Img
                Case ProgramaApilado.Helicon
                    ' The eight values are the image count, the step and total travel from
                    ' frmPrincipal with mm appended, the folder, the source range, the method
                    ' message, the final file name, and tsTotal formatted as in the log.
                    pathEstado = _
                        LongitudAtt & vbCrLf & _
                        frmPrincipal.edDesplazamiento.Text & " mm" & vbCrLf & _
                        frmPrincipal.edDesplazamientoTotal.Text & " mm" & vbCrLf & _
                        cfg.PathFotos & vbCrLf & _
                        RM.GetString("String01") & Format(numImagenIni, "000000") & ".jpg" & " " & RM.GetString("String13") & " " & RM.GetString("String01") & Format(numImagenFin, "000000") & ".jpg" & vbCrLf & _
                        msgApilado & vbCrLf & IIf(Not isResumen, RM.GetString("String02") & "H" & Format(numImagenIni, "000000") & ".jpg", RM.GetString("String02") & "H" & Format(numImagenIni, "000000") & "_" & frmPrincipal.frmRsm.sufijoApiladoHelicon & ".jpg") & vbCrLf & _
                        String.Format("{0:00}:{1:00}:{2:00}.{3:00}", tsTotal.Hours, tsTotal.Minutes, tsTotal.Seconds, tsTotal.Milliseconds \ 10)
                    ' In normal mode the entry records whether a crop was used. When one was, the
                    ' current RectRecorte is copied to frmRsm.RectRecorteAntes and btRecortarAntes
                    ' is enabled; otherwise the button is disabled.
                    If Not isResumen Then
                        resumenLB = New frmResumen.Apilados
                        resumenLB.lbApilado = PathEstadoRelativo
                        resumenLB.edApilado = pathEstado
                        ' The stored file name is built the same way as FicheroSalida, so the
                        ' entry points at the file just checked.
                        resumenLB.fichApilado = RM.GetString("String02") & "H" & Format(numImagenIni, "000000") & ".jpg"
                        If frmPrincipal.RealizarRecorte Then
                            frmPrincipal.frmRsm.RectRecorteAntes = frmPrincipal.RectRecorte
                            resumenLB.RecortarAntes = True
                            frmPrincipal.frmRsm.btRecortarAntes.Enabled = True
                        Else
                            frmPrincipal.frmRsm.btRecortarAntes.Enabled = False
                        End If
                        ' TamSalida comes from cfg here but from frmRsm.edTamSalida in summary
                        ' mode, the same sources the copy step read its size choice from.
                        resumenLB.TamSalida = cfg.TamSalida
                        ' Marks the entry as made by sub-stacking with this program.
                        resumenLB.SubApiladoHelicon = True
                        frmPrincipal.frmRsm.colApilados.Add(resumenLB)
                    Else
                        ' In summary mode the entry takes its crop and size choices from frmRsm,
                        ' and a checked row named after the result file is added to ListaApilados.
                        resumenLB1 = New frmResumen.Apilados
                        resumenLB1.lbApilado = PathEstadoRelativo
                        resumenLB1.edApilado = pathEstado
                        resumenLB1.fichApilado = RM.GetString("String02") & "H" & Format(numImagenIni, "000000") & "_" & frmPrincipal.frmRsm.sufijoApiladoHelicon & ".jpg"
                        resumenLB1.RecortarAntes = frmPrincipal.frmRsm.btRecortarAntes.Checked
                        resumenLB1.TamSalida = frmPrincipal.frmRsm.edTamSalida.Text
                        resumenLB1.SubApiladoHelicon = True
                        frmPrincipal.frmRsm.colApilados.Add(resumenLB1)
                        valor = resumenLB1.fichApilado
                        row = New System.Windows.Forms.ListViewItem(valor)
                        row.Checked = True
                        ' Every row is deselected first, so the new last row ends up as the only
                        ' selected one and the list gets the focus.
                        For num = 0 To frmPrincipal.frmRsm.ListaApilados.Items.Count - 1
                            frmPrincipal.frmRsm.ListaApilados.Items(num).Selected = False
                        Next
                        frmPrincipal.frmRsm.ListaApilados.Items.Add(row)
                        frmPrincipal.frmRsm.ListaApilados.Items(frmPrincipal.frmRsm.ListaApilados.Items.Count - 1).Selected = True
                        frmPrincipal.frmRsm.ListaApilados.Select()
                        Application.DoEvents()
                        ' The suffix goes up only after its current value has been used for the
                        ' file, the status text and the row. The next summary run then writes a
                        ' new file instead of overwriting this one.
                        frmPrincipal.frmRsm.sufijoApiladoHelicon = frmPrincipal.frmRsm.sufijoApiladoHelicon + 1
                    End If
                ' Builds the same record as the Helicon case, with the letter C, the CombineZP
                ' suffix and the SubApiladoCombineZP flag.
                Case ProgramaApilado.CombineZP
                    pathEstado = _
                        LongitudAtt & vbCrLf & _
                        frmPrincipal.edDesplazamiento.Text & " mm" & vbCrLf & _
                        frmPrincipal.edDesplazamientoTotal.Text & " mm" & vbCrLf & _
                        cfg.PathFotos & vbCrLf & _
                        RM.GetString("String01") & Format(numImagenIni, "000000") & ".jpg" & " " & RM.GetString("String13") & " " & RM.GetString("String01") & Format(numImagenFin, "000000") & ".jpg" & vbCrLf & _
                        msgApilado & vbCrLf & IIf(Not isResumen, RM.GetString("String02") & "C" & Format(numImagenIni, "000000") & ".jpg", RM.GetString("String02") & "C" & Format(numImagenIni, "000000") & "_" & frmPrincipal.frmRsm.sufijoApiladoCombineZP & ".jpg") & vbCrLf & _
                        String.Format("{0:00}:{1:00}:{2:00}.{3:00}", tsTotal.Hours, tsTotal.Minutes, tsTotal.Seconds, tsTotal.Milliseconds \ 10)
                    If Not isResumen Then
                        resumenLB = New frmResumen.Apilados
                        resumenLB.lbApilado = PathEstadoRelativo
                        resumenLB.edApilado = pathEstado
                        resumenLB.fichApilado = RM.GetString("String02") & "C" & Format(numImagenIni, "000000") & ".jpg"
                        If frmPrincipal.RealizarRecorte Then
                            frmPrincipal.frmRsm.RectRecorteAntes = frmPrincipal.RectRecorte
                            resumenLB.RecortarAntes = True
                            frmPrincipal.frmRsm.btRecortarAntes.Enabled = True
                        Else
                            frmPrincipal.frmRsm.btRecortarAntes.Enabled = False
                        End If
                        resumenLB.TamSalida = cfg.TamSalida
                        resumenLB.SubApiladoCombineZP = True
                        frmPrincipal.frmRsm.colApilados.Add(resumenLB)
                    Else
                        resumenLB1 = New frmResumen.Apilados
                        resumenLB1.lbApilado = PathEstadoRelativo
                        resumenLB1.edApilado = pathEstado
                        resumenLB1.fichApilado = RM.GetString("String02") & "C" & Format(numImagenIni, "000000") & "_" & frmPrincipal.frmRsm.sufijoApiladoCombineZP & ".jpg"
                        resumenLB1.RecortarAntes = frmPrincipal.frmRsm.btRecortarAntes.Checked
                        resumenLB1.TamSalida = frmPrincipal.frmRsm.edTamSalida.Text
                        resumenLB1.SubApiladoCombineZP = True
                        frmPrincipal.frmRsm.colApilados.Add(resumenLB1)
                        valor = resumenLB1.fichApilado
                        row = New System.Windows.Forms.ListViewItem(valor)
                        row.Checked = True
                        For num = 0 To frmPrincipal.frmRsm.ListaApilados.Items.Count - 1
                            frmPrincipal.frmRsm.ListaApilados.Items(num).Selected = False
                        Next
                        frmPrincipal.frmRsm.ListaApilados.Items.Add(row)
                        frmPrincipal.frmRsm.ListaApilados.Items(frmPrincipal.frmRsm.ListaApilados.Items.Count - 1).Selected = True
                        frmPrincipal.frmRsm.ListaApilados.Select()
                        Application.DoEvents()
                        ' Increased after use, as in the Helicon case, so the next summary result
                        ' gets a new name.
                        frmPrincipal.frmRsm.sufijoApiladoCombineZP = frmPrincipal.frmRsm.sufijoApiladoCombineZP + 1
                    End If
                ' Builds the same record as the Helicon case, with the letter Z, the Zerene suffix
                ' and the SubApiladoZerene flag.
                Case ProgramaApilado.Zerene
                    pathEstado = _
                        LongitudAtt & vbCrLf & _
                        frmPrincipal.edDesplazamiento.Text & " mm" & vbCrLf & _
                        frmPrincipal.edDesplazamientoTotal.Text & " mm" & vbCrLf & _
                        cfg.PathFotos & vbCrLf & _
                        RM.GetString("String01") & Format(numImagenIni, "000000") & ".jpg" & " " & RM.GetString("String13") & " " & RM.GetString("String01") & Format(numImagenFin, "000000") & ".jpg" & vbCrLf & _
                        msgApilado & vbCrLf & IIf(Not isResumen, RM.GetString("String02") & "Z" & Format(numImagenIni, "000000") & ".jpg", RM.GetString("String02") & "Z" & Format(numImagenIni, "000000") & "_" & frmPrincipal.frmRsm.sufijoApiladoZerene & ".jpg") & vbCrLf & _
                        String.Format("{0:00}:{1:00}:{2:00}.{3:00}", tsTotal.Hours, tsTotal.Minutes, tsTotal.Seconds, tsTotal.Milliseconds \ 10)
                    If Not isResumen Then
                        resumenLB = New frmResumen.Apilados
                        resumenLB.lbApilado = PathEstadoRelativo
                        resumenLB.edApilado = pathEstado
                        resumenLB.fichApilado = RM.GetString("String02") & "Z" & Format(numImagenIni, "000000") & ".jpg"
                        If frmPrincipal.RealizarRecorte Then
                            frmPrincipal.frmRsm.RectRecorteAntes = frmPrincipal.RectRecorte
                            resumenLB.RecortarAntes = True
                            frmPrincipal.frmRsm.btRecortarAntes.Enabled = True
                        Else
                            frmPrincipal.frmRsm.btRecortarAntes.Enabled = False
                        End If
                        resumenLB.TamSalida = cfg.TamSalida
                        resumenLB.SubApiladoZerene = True
                        frmPrincipal.frmRsm.colApilados.Add(resumenLB)
                    Else
                        resumenLB1 = New frmResumen.Apilados
                        resumenLB1.lbApilado = PathEstadoRelativo
                        resumenLB1.edApilado = pathEstado
                        resumenLB1.fichApilado = RM.GetString("String02") & "Z" & Format(numImagenIni, "000000") & "_" & frmPrincipal.frmRsm.sufijoApiladoZerene & ".jpg"
                        resumenLB1.RecortarAntes = frmPrincipal.frmRsm.btRecortarAntes.Checked
                        resumenLB1.TamSalida = frmPrincipal.frmRsm.edTamSalida.Text
                        resumenLB1.SubApiladoZerene = True
                        frmPrincipal.frmRsm.colApilados.Add(resumenLB1)
                        valor = resumenLB1.fichApilado
                        row = New System.Windows.Forms.ListViewItem(valor)
                        row.Checked = True
                        For num = 0 To frmPrincipal.frmRsm.ListaApilados.Items.Count - 1
                            frmPrincipal.frmRsm.ListaApilados.Items(num).Selected = False
                        Next
                        frmPrincipal.frmRsm.ListaApilados.Items.Add(row)
                        frmPrincipal.frmRsm.ListaApilados.Items(frmPrincipal.frmRsm.ListaApilados.Items.Count - 1).Selected = True
                        frmPrincipal.frmRsm.ListaApilados.Select()
                        Application.DoEvents()
                        ' Increased after use, as in the other cases, so the next summary result
                        ' gets a new name.
                        frmPrincipal.frmRsm.sufijoApiladoZerene = frmPrincipal.frmRsm.sufijoApiladoZerene + 1
                    End If
            End Select
        Catch ex As Exception
            ' Any exception in the run, such as a missing launch file or a failed copy, ends it
            ' here with a message showing the full exception text. Nothing is hidden or reset on
            ' this path.
            MessageBox.Show(RM.GetString("String08") & " " & ex.Message & ". " & ex.ToString)
        End Try
    End Sub
#End Region

End Class
