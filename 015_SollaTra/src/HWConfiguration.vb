''' <summary>
''' Holds layout settings for a row of bar elements and works out their spacing. HWConfigSetting is
''' a plain record tying a face id, a vertex id, a direction code and a configuration string
''' together. HWConfiguration keeps the length, spacing, start and end distances, element count,
''' rotations and hardware file names. Callers fill it through its checked property setters, or
''' through SetValues and SetRotation, which assign without checks, and then call CalculateValues to
''' derive whichever of count, start, end or step the chosen Mode leaves open. The results are
''' written back into the same fields, so read them only after a successful call.
''' </summary>
Public Class HWConfigSetting
    Private m_iIDFace As Integer
    Private m_iIDVertex As Integer
    Private m_iDirection As Integer
    Private m_strConfig As String
    Public Sub New()
    End Sub
    ''' <summary>
    ''' The configuration string comes third and the direction last, so the argument order differs
    ''' from the order of the properties.
    ''' </summary>
    Public Sub New(iFace As Integer, iVertex As Integer, strConfig As String, iDirection As Integer)
        m_iIDFace = iFace
        m_iIDVertex = iVertex
        m_strConfig = strConfig
        m_iDirection = iDirection
    End Sub
    Public Property IDFace As Integer
        Get
            Return m_iIDFace
        End Get
        Set(value As Integer)
            m_iIDFace = value
        End Set
    End Property
    Public Property IDVertex As Integer
        Get
            Return m_iIDVertex
        End Get
        Set(value As Integer)
            m_iIDVertex = value
        End Set
    End Property
    Public Property IDDirection As Integer
        Get
            Return m_iDirection
        End Get
        Set(value As Integer)
            m_iDirection = value
        End Set
    End Property
    Public Property HWConfiguration As String
        Get
            Return m_strConfig
        End Get
        Set(value As String)
            m_strConfig = value
        End Set
    End Property
End Class
''' <summary>
''' Mutable layout for one row of elements; CalculateValues reads and overwrites its own fields, and
''' Copy clones every field except the calculated step and the Z position.
''' </summary>
Public Class HWConfiguration
    Private m_dThickness As Double 'spessore barra
    Private m_dLength As Double 'lunghezza barre
    Private m_iMode As Integer 'modalità setting
    'uno dei parametri può essere ricalcolato in modo automatico in base diverso a seconda della modalità settink
    'in modalità distanza spaziatura nota, il numero di elementi e quindi la distanza offset viene calcolata dall'algoritmoi
    'in modalità manuale, si lasciano libere le distanze
    Private m_dStep As Double 'distanza spaziatura
    Private m_dD0 As Double 'distanza primo elemento
    Private m_dD1 As Double 'distanza ultimo elemento
    Private m_dOffCnt As Double 'offset dal centro nel caso di numero dispari di elementi
    Private m_iN As Integer 'numero elementi
    Private m_bOptimized As Boolean 'abilita calcolo automatico case managing
    ''' <summary>
    ''' Written only by CalculateValues in modes 3 and 4; other modes leave the previous value in
    ''' place.
    ''' </summary>
    Private m_dCalStep As Double 'spaziatura calcolata in base a numero elementi e distanza di fine

    Private m_dRotX As Double 'rotazioni nel piano XY da propagare a tutti gli iniettori (sia defailt che presenti in griglia)  
    Private m_dRotY As Double
    Private m_dRotZ As Double
    Private m_dRotAngle As Double 'rotazione con angolo rispetto a piano ortogonale
    Private m_strPositionalParam As String 'nome parametro posizionamento

    Private m_strHWFileName As String 'file csv con parametri iniettori
    Private m_strHWName As String 'nome iniettore
    Private m_strHWDir As String 'dir files iniettori
    Private m_strHWLib As String 'libreria 

    Private m_bNotInGrid As Boolean  'barre non allineate su una griglia

    Private m_dPositionZ As Double 'quando la barra non è in griglia viene aggiunta una componente z

    ''' <summary>
    ''' Delegates to Copy, so a Nothing source raises NullReferenceException.
    ''' </summary>
    Public Sub New(cSource As HWConfiguration)
        Copy(cSource)
    End Sub

    Public Sub New()
    End Sub
    Public Property NotInGrid As Boolean
        Get
            Return m_bNotInGrid
        End Get
        Set(value As Boolean)
            m_bNotInGrid = value
        End Set
    End Property
    Public Property PositionalParam As String
        Get
            Return m_strPositionalParam
        End Get
        Set(value As String)
            m_strPositionalParam = value
        End Set
    End Property

    Public Property ZPosition As Double
        Get
            Return m_dPositionZ
        End Get
        Set(value As Double)
            m_dPositionZ = value
        End Set
    End Property

    ''' <summary>
    ''' Zero or negative lengths are ignored and the old value stays; SetValues bypasses this check.
    ''' </summary>
    Public Property Length As Double
        Get
            Return m_dLength
        End Get
        Set(value As Double)
            If value > 0 Then
                m_dLength = value
            End If
        End Set
    End Property

    Public Property Thickness As Double
        Get
            Return m_dThickness
        End Get
        Set(value As Double)
            m_dThickness = value
        End Set
    End Property

    Public Property Mode As Integer
        Get
            Return m_iMode
        End Get
        Set(value As Integer)
            m_iMode = value
        End Set
    End Property

    ''' <summary>
    ''' Non-positive steps are ignored here, but SetValues can still store zero, which the divisions
    ''' in CalculateValues then meet.
    ''' </summary>
    Public Property StepDist As Double
        Get
            Return m_dStep
        End Get
        Set(value As Double)
            If value > 0 Then
                m_dStep = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Has no setter; only modes 3 and 4 of CalculateValues refresh it.
    ''' </summary>
    Public ReadOnly Property StepCalculated As Double
        Get
            Return m_dCalStep
        End Get
    End Property
    ''' <summary>
    ''' Negative distances are silently ignored, keeping the previous value.
    ''' </summary>
    Public Property StartDistance As Double
        Get
            Return m_dD0
        End Get
        Set(value As Double)
            If value >= 0 Then
                m_dD0 = value
            End If
        End Set
    End Property

    Public Property EndDistance As Double
        Get
            Return m_dD1
        End Get
        Set(value As Double)
            If value >= 0 Then
                m_dD1 = value
            End If
        End Set
    End Property

    Public Property OffsetFromCenter As Double
        Get
            Return m_dOffCnt
        End Get
        Set(value As Double)
            m_dOffCnt = value
        End Set
    End Property

    ''' <summary>
    ''' Zero or negative counts are ignored; modes 0 and 1 may still overwrite the count when
    ''' Optimized is set.
    ''' </summary>
    Public Property Elements As Integer
        Get
            Return m_iN
        End Get
        Set(value As Integer)
            If value > 0 Then
                m_iN = value
            End If
        End Set
    End Property
    Public Property Optimized As Boolean
        Get
            Return m_bOptimized
        End Get
        Set(value As Boolean)
            m_bOptimized = value
        End Set
    End Property

    Public Property RotationX As Double
        Get
            Return m_dRotX
        End Get
        Set(value As Double)
            m_dRotX = value
        End Set
    End Property

    Public Property RotationY As Double
        Get
            Return m_dRotY
        End Get
        Set(value As Double)
            m_dRotY = value
        End Set
    End Property

    Public Property RotationZ As Double
        Get
            Return m_dRotZ
        End Get
        Set(value As Double)
            m_dRotZ = value
        End Set
    End Property

    Public Property AngleRotation As Double
        Get
            Return m_dRotAngle
        End Get
        Set(value As Double)
            m_dRotAngle = value
        End Set
    End Property

    Public Property HWFileName As String
        Get
            Return m_strHWFileName
        End Get
        Set(value As String)
            m_strHWFileName = value
        End Set
    End Property
    Public Property HWName As String
        Get
            Return m_strHWName
        End Get
        Set(value As String)
            m_strHWName = value
        End Set
    End Property
    Public Property HWDir As String
        Get
            Return m_strHWDir
        End Get
        Set(value As String)
            m_strHWDir = value
        End Set
    End Property

    Public Property HWLib As String
        Get
            Return m_strHWLib
        End Get
        Set(value As String)
            m_strHWLib = value
        End Set
    End Property
    ''' <summary>
    ''' Assigns straight to the fields, skipping the range checks of the setters; thickness, offset,
    ''' rotations, directory, library and Z position are left untouched.
    ''' </summary>
    Public Sub SetValues(dLength As Double, iMode As Integer, dStep As Double,
                                d0 As Double, d1 As Double, iNumElm As Integer, bOpt As Boolean,
                                    strHWFName As String, strHWName As String, strPosParam As String)
        m_dLength = dLength
        m_iMode = iMode
        m_dStep = dStep
        m_dD0 = d0
        m_dD1 = d1
        m_iN = iNumElm
        m_bOptimized = bOpt
        m_strHWName = strHWName
        m_strHWFileName = strHWFName
        m_strPositionalParam = strPosParam
    End Sub
    ''' <summary>
    ''' Stores the four values as given, with no unit conversion or range check.
    ''' </summary>
    Public Sub SetRotation(drx As Double, dry As Double, drz As Double, drangle As Double)
        m_dRotX = drx
        m_dRotY = dry
        m_dRotZ = drz
        m_dRotAngle = drangle
    End Sub

    ''' <summary>
    ''' A zero argument falls back to the stored Length. Returns False for a non-positive length,
    ''' for a mode 3 step that fits no whole multiple, or on any exception; a Mode outside 0 to 4
    ''' changes nothing and returns True.
    ''' </summary>
    Public Function CalculateValues(Optional dLen As Double = 0) As Boolean
        If dLen = 0 Then dLen = m_dLength
        If dLen <= 0 Then Return False
        Try

            Select Case m_iMode
                Case 0 ' passo assegnato
                    If m_bOptimized Then
                        ' The count is rounded to an Integer, then topped up if the row falls
                        ' short. Example: length 100, D0 10, step 20 gives 90 / 20 = 4.5, which
                        ' rounds to 4; 4 × 20 + 10 = 90 < 100, so the count becomes 5.
                        m_iN = Math.Abs((dLen - m_dD0) / m_dStep)
                        If ((m_iN * m_dStep) + m_dD0 < dLen) Then
                            m_iN += 1
                        End If
                    End If

                    ' The end distance is whatever remains after D0 and N − 1 steps: 100 − 10 − 4
                    ' × 20 = 10. An assigned count that is too large for the length makes it
                    ' negative.
                    m_dD1 = dLen - m_dD0 - (m_iN - 1) * m_dStep

                Case 1 ' caso tre

                    'DISTRIBUZIONE AUTOMATICA CON N ASSEGNATO --- pitch unknown
                    If m_bOptimized Then
                        ' Int floors the quotient, so a length of 100 and a step of 20 give 5
                        ' elements.
                        m_iN = Int(dLen / m_dStep)
                    End If
                    ' With an odd count the middle element sits at the centre: 5 elements give D0
                    ' = 50 − 2 × 20 = 10.
                    If (m_iN Mod 2) <> 0 Then
                        m_dD0 = dLen / 2 - Int(m_iN / 2) * m_dStep

                        If m_iN = 1 Then
                            ' A single element goes to the centre, shifted by OffsetFromCenter.
                            m_dD0 = dLen / 2 + m_dOffCnt
                        End If
                    Else
                        ' With an even count the two middle elements straddle the centre by half a
                        ' step. Example: 4 elements give D0 = 50 − 10 − 1 × 20 = 20, placing them
                        ' at 20, 40, 60 and 80.
                        m_dD0 = dLen / 2 - m_dStep / 2 - Int((m_iN - 2) / 2) * m_dStep
                    End If
                    ' The centred layout is symmetric, so the end distance mirrors the start.
                    m_dD1 = m_dD0
                Case 2
                    'DISTRIBUZIONE AUTOMATICA CON D0 uguale a D1 ASSEGNATE N assegnato, - Step unknown,
                    If m_iN > 1 Then
                        ' Overwrites StepDist with the even pitch. Example: length 100, D0 = D1 =
                        ' 10 and 5 elements give 80 / 4 = 20.
                        m_dStep = (dLen - m_dD0 - m_dD1) / (m_iN - 1)
                    Else
                        ' With one element or none, the remaining span is simply halved.
                        m_dStep = (dLen - m_dD0 - m_dD1) / 2
                    End If
                Case 3 'passo minimo
                    'DISTRIBUZIONE CON PASSO Step,  N Assegnato, D0 e D1 unknown

                    If m_iN > 1 Then
                        ' dActStep keeps the exact span per gap, without rounding.
                        ' Example: length 100, D0 = D1 = 10, four elements give 80 / 3 =
                        ' 26.67.
                        Dim dActStep As Double = (dLen - m_dD0 - m_dD1) / (m_iN - 1)
                        ' Int floors to whole multiples of the step: 26.67 / 5 = 5.33 becomes 5,
                        ' so the calculated step is 25.
                        Dim iNStep = Int(dActStep / m_dStep)
                        m_dCalStep = iNStep * m_dStep
                        ' Zero or less means even one step does not fit into the gap;
                        ' StepCalculated keeps that value when False is returned.
                        If m_dCalStep <= 0 Then Return False
                    End If

                Case 4 ' N assegnato, D0 e D1 uguali,  Step unknown
                    If m_iN > 1 Then
                        ' Same formula as mode 2, but the result goes to StepCalculated and
                        ' StepDist keeps its entered value.
                        m_dCalStep = (dLen - m_dD0 - m_dD1) / (m_iN - 1)
                    Else
                        m_dCalStep = (dLen - m_dD0 - m_dD1) / 2
                    End If
            End Select


            Return True
        Catch ex As Exception
            ' This is reached, for example, in optimized mode 0 with a zero step, where the
            ' infinite quotient overflows the conversion to Integer.
            Return False
        End Try

    End Function


    ''' <summary>
    ''' A Nothing source raises NullReferenceException; the calculated step and the Z position are
    ''' not carried over.
    ''' </summary>
    Public Sub Copy(cSource As HWConfiguration)
        m_dThickness = cSource.Thickness ''spessore barra
        m_dLength = cSource.Length  ' lunghezza lato
        m_iMode = cSource.Mode
        m_dStep = cSource.StepDist
        m_dD0 = cSource.StartDistance
        m_dD1 = cSource.EndDistance
        m_dOffCnt = cSource.OffsetFromCenter
        m_iN = cSource.Elements
        m_bOptimized = cSource.Optimized
        m_dRotX = cSource.RotationX
        m_dRotY = cSource.RotationY
        m_dRotZ = cSource.RotationZ
        m_dRotAngle = cSource.AngleRotation
        m_strPositionalParam = cSource.PositionalParam

        m_strHWFileName = cSource.HWFileName
        m_strHWName = cSource.HWName
        m_strHWDir = cSource.HWDir
        m_strHWLib = cSource.HWLib
        m_bNotInGrid = cSource.NotInGrid
    End Sub
End Class
