' Plain serializable data holders for one measurement element: a flagged text line, a group of
' modal part, area and region data, status flags, name variants, a part record with an ID object,
' and a tolerance record. Most types only store values set by callers. oK701 is the exception:
' each of its four text setters parses the text into a matching Double tolerance. Reference-type
' fields such as Modals.SNR, Modals.H, Modals.Messregion and OneSNR.UID are created by their field
' initializers, so they are not Nothing unless a caller assigns Nothing. FMKName, Modals,
' MessregionsKennung, IxvivanH, SNR and oK701 copy themselves through MemberwiseClone.
Namespace IXVIVANMessData
    ''' <summary>
    ''' Present and Zeile are independent, so assigning a line does not set Present; callers must
    ''' set both.
    ''' </summary>
    <Serializable()>
    Public Class FMKName
        Implements ICloneable

        ''' <summary>
        ''' The empty constructor leaves Present False and Zeile Nothing until a caller assigns
        ''' them.
        ''' </summary>
        Public Sub New()

        End Sub

        Protected _Present As Boolean
        Public Property Present() As Boolean
            Get
                Return _Present
            End Get
            Set(ByVal value As Boolean)
                _Present = value
            End Set
        End Property
        Protected _Zeile As String
        Public Property Zeile() As String
            Get
                Return _Zeile
            End Get
            Set(ByVal value As String)
                _Zeile = value
            End Set
        End Property
#Region "Clone"
        ''' <summary>
        ''' The fields are a Boolean and a String, and .NET strings are immutable, so the copy
        ''' cannot be changed through the original.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone
        End Function
#End Region
    End Class
    ''' <summary>
    ''' Modals bundles a part record, an area record and a region record with three loose values;
    ''' the three records exist from construction onward.
    ''' </summary>
    <Serializable()>
    Public Class Modals
        Implements ICloneable

        Public Sub New()

        End Sub
        Protected _SNR As New SNR
        Public Property SNR() As SNR
            Get
                Return _SNR
            End Get
            Set(ByVal value As SNR)
                _SNR = value
            End Set
        End Property
        Protected _H As New IxvivanH
        Public Property H() As IxvivanH
            Get
                Return _H
            End Get
            Set(ByVal value As IxvivanH)
                _H = value
            End Set
        End Property
        Protected _Messregion As New MessregionsKennung
        Public Property Messregion() As MessregionsKennung
            Get
                Return _Messregion
            End Get
            Set(ByVal value As MessregionsKennung)
                _Messregion = value
            End Set
        End Property
        ''' <summary>
        ''' sBS and dBS are stored separately, and nothing here keeps the text and the number in
        ''' step, unlike the tolerance setters in oK701.
        ''' </summary>
        Protected _sBS As String
        Public Property sBS() As String
            Get
                Return _sBS
            End Get
            Set(ByVal value As String)
                _sBS = value
            End Set
        End Property
        Protected _dBS As Double
        Public Property dBS() As Double
            Get
                Return _dBS
            End Get
            Set(ByVal value As Double)
                _dBS = value
            End Set
        End Property
        ''' <summary>
        ''' This FeatureIndex is separate from SNR.FeatureIndex, and assigning one does not change
        ''' the other.
        ''' </summary>
        Protected _FeatureIndex As String
        Public Property FeatureIndex() As String
            Get
                Return _FeatureIndex
            End Get
            Set(ByVal value As String)
                _FeatureIndex = value
            End Set
        End Property
#Region "Clone"
        ''' <summary>
        ''' MemberwiseClone copies references, so the clone shares the same SNR, IxvivanH and
        ''' MessregionsKennung objects with the original. Changing a property on one of them shows
        ''' in both; assign a new object to separate them.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone
        End Function
#End Region
    End Class
    ''' <summary>
    ''' All three fields are strings, so a clone made by Clone cannot be changed through the
    ''' original.
    ''' </summary>
    <Serializable()>
    Public Class MessregionsKennung
        Implements ICloneable

        Public Sub New()

        End Sub
        Protected _Messregion As String
        Public Property Messregion() As String
            Get
                Return _Messregion
            End Get
            Set(ByVal value As String)
                _Messregion = value
            End Set
        End Property
        Protected _BenennungMessregion As String
        Public Property BenennungMessregion() As String
            Get
                Return _BenennungMessregion
            End Get
            Set(ByVal value As String)
                _BenennungMessregion = value
            End Set
        End Property
        Protected _Inline As String
        Public Property Inline() As String
            Get
                Return _Inline
            End Get
            Set(ByVal value As String)
                _Inline = value
            End Set
        End Property
#Region "Clone"
        ''' <summary>
        ''' The copy is independent because every field is an immutable String.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone
        End Function
#End Region
    End Class

    ''' <summary>
    ''' Every field is a String, so Clone gives a copy that edits to the original do not reach; the
    ''' property name Sachnunmmer is spelled as declared and must be matched exactly by callers.
    ''' </summary>
    <Serializable()>
    Public Class IxvivanH
        Implements ICloneable

        Public Sub New()

        End Sub
        Protected _Inline As String
        Public Property Inline() As String
            Get
                Return _Inline
            End Get
            Set(ByVal value As String)
                _Inline = value
            End Set
        End Property
        ''' <summary>
        ''' Used as the area part of long-form names built by IXVIVANMessElement.Get_FinalName.
        ''' </summary>
        Protected _Bereichsnummer As String
        Public Property Bereichsnummer() As String
            Get
                Return _Bereichsnummer
            End Get
            Set(ByVal value As String)
                _Bereichsnummer = value
            End Set
        End Property
        Protected _Bereich As String
        Public Property Bereich() As String
            Get
                Return _Bereich
            End Get
            Set(ByVal value As String)
                _Bereich = value
            End Set
        End Property
        Protected _Bezeichnung As String
        Public Property Bezeichnung() As String
            Get
                Return _Bezeichnung
            End Get
            Set(ByVal value As String)
                _Bezeichnung = value
            End Set
        End Property
        Protected _Sachnunmmer As String
        Public Property Sachnunmmer() As String
            Get
                Return _Sachnunmmer
            End Get
            Set(ByVal value As String)
                _Sachnunmmer = value
            End Set
        End Property
#Region "Clone"
        ''' <summary>
        ''' The copy is independent because every field is an immutable String.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone
        End Function
#End Region
    End Class

    ''' <summary>
    ''' Unlike the other holders, ElementStatus has no Clone, and nothing enforces a combination of
    ''' its flags; for example blAusPP, blAusDatei and blInPPundDatei may all be True at once.
    ''' </summary>
    <Serializable()>
    Public Class ElementStatus
        Private _blAusPP As Boolean
        Public Property blAusPP() As Boolean
            Get
                Return _blAusPP
            End Get
            Set(ByVal value As Boolean)
                _blAusPP = value
            End Set
        End Property
        Private _blAusDatei As Boolean
        Public Property blAusDatei() As Boolean
            Get
                Return _blAusDatei
            End Get
            Set(ByVal value As Boolean)
                _blAusDatei = value
            End Set
        End Property
        Private _blInPPundDatei As Boolean
        Public Property blInPPundDatei() As Boolean
            Get
                Return _blInPPundDatei
            End Get
            Set(ByVal value As Boolean)
                _blInPPundDatei = value
            End Set
        End Property
        Private _blReplace As Boolean
        Public Property blReplace() As Boolean
            Get
                Return _blReplace
            End Get
            Set(ByVal value As Boolean)
                _blReplace = value
            End Set
        End Property
        ''' <summary>
        ''' It defaults to 0, so an index that was never set cannot be told apart from an explicit
        ''' 0.
        ''' </summary>
        Private _indOtherList As Integer
        Public Property indOtherList() As Integer
            Get
                Return _indOtherList
            End Get
            Set(ByVal value As Integer)
                _indOtherList = value
            End Set
        End Property
        Private _blLöschen As Boolean
        Public Property blLöschen() As Boolean
            Get
                Return _blLöschen
            End Get
            Set(ByVal value As Boolean)
                _blLöschen = value
            End Set
        End Property
        Private _IsMarked As Boolean
        Public Property IsMarked() As Boolean
            Get
                Return _IsMarked
            End Get
            Set(ByVal value As Boolean)
                _IsMarked = value
            End Set
        End Property
        Private _blAppearsInPP As Boolean
        Public Property blAppearsInPP() As Boolean
            Get
                Return _blAppearsInPP
            End Get
            Set(ByVal value As Boolean)
                _blAppearsInPP = value
            End Set
        End Property
        Private _IsPresentInPPWithOldName As Boolean
        Public Property IsPresentInPPWithOldName() As Boolean
            Get
                Return _IsPresentInPPWithOldName
            End Get
            Set(ByVal value As Boolean)
                _IsPresentInPPWithOldName = value
            End Set
        End Property

    End Class
    ''' <summary>
    ''' The fields are Strings, one Double and one Boolean, so Clone gives a fully independent copy.
    ''' </summary>
    <Serializable()>
    Public Class SNR
        Implements ICloneable

        Public Sub New()

        End Sub
        Protected _Inline As String
        Public Property Inline() As String
            Get
                Return _Inline
            End Get
            Set(ByVal value As String)
                _Inline = value
            End Set
        End Property
        ''' <summary>
        ''' TeilNr and FeatureIndex feed both referenced feature names built in IXVIVANMessElement.
        ''' TeilNr appears only in the long form, while FeatureIndex appears in both forms.
        ''' </summary>
        Protected _TeilNr As String
        Public Property TeilNr() As String
            Get
                Return _TeilNr
            End Get
            Set(ByVal value As String)
                _TeilNr = value
            End Set
        End Property
        Protected _ENr As String
        Public Property ENr() As String
            Get
                Return _ENr
            End Get
            Set(ByVal value As String)
                _ENr = value
            End Set
        End Property
        Protected _Index As String
        Public Property Index() As String
            Get
                Return _Index
            End Get
            Set(ByVal value As String)
                _Index = value
            End Set
        End Property
        Protected _BennenungTeil As String
        Public Property BennenungTeil() As String
            Get
                Return _BennenungTeil
            End Get
            Set(ByVal value As String)
                _BennenungTeil = value
            End Set
        End Property
        ''' <summary>
        ''' The text Blechstaerke, the number dBlechstaerke and the flag HasAttributBlechstärke are
        ''' stored separately, so setting one leaves the other two unchanged.
        ''' </summary>
        Protected _Blechstaerke As String
        Public Property Blechstaerke() As String
            Get
                Return _Blechstaerke
            End Get
            Set(ByVal value As String)
                _Blechstaerke = value
            End Set
        End Property
        ''' <summary>
        ''' dBlechstaerke defaults to 0 and is not derived from Blechstaerke anywhere in this class.
        ''' </summary>
        Protected _dBlechstaerke As Double
        Public Property dBlechstaerke() As Double
            Get
                Return _dBlechstaerke
            End Get
            Set(ByVal value As Double)
                _dBlechstaerke = value
            End Set
        End Property
        ''' <summary>
        ''' The flag defaults to False and is not set when Blechstaerke or dBlechstaerke is
        ''' assigned.
        ''' </summary>
        Protected _HasAttributBlechstärke As Boolean
        Public Property HasAttributBlechstärke() As Boolean
            Get
                Return _HasAttributBlechstärke
            End Get
            Set(ByVal value As Boolean)
                _HasAttributBlechstärke = value
            End Set
        End Property
        Protected _Dokumententeil As String
        Public Property Dokumententeil() As String
            Get
                Return _Dokumententeil
            End Get
            Set(ByVal value As String)
                _Dokumententeil = value
            End Set
        End Property
        Protected _Alternative As String
        Public Property Alternative() As String
            Get
                Return _Alternative
            End Get
            Set(ByVal value As String)
                _Alternative = value
            End Set
        End Property
        Protected _DokumentenTyp As String
        Public Property DokumentenTyp() As String
            Get
                Return _DokumentenTyp
            End Get
            Set(ByVal value As String)
                _DokumentenTyp = value
            End Set
        End Property

        Protected _FeatureIndex As String
        Public Property FeatureIndex() As String
            Get
                Return _FeatureIndex
            End Get
            Set(ByVal value As String)
                _FeatureIndex = value
            End Set
        End Property
#Region "Clone"
        ''' <summary>
        ''' The copy is independent because every field is a String, Double or Boolean.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone
        End Function
#End Region
    End Class

    ''' <summary>
    ''' Adresse has no Clone, and FinalName, FinalNameOld, FinalNameLong and FinalNameShort are
    ''' stored separately; this class does not derive one from another.
    ''' </summary>
    <Serializable()>
    Public Class Adresse

        Public Sub New()

        End Sub

        Private _FinalName As String
        Public Property FinalName() As String
            Get
                Return _FinalName
            End Get
            Set(ByVal Value As String)
                _FinalName = Value
            End Set
        End Property

        Private _FinalNameOld As String
        Public Property FinalNameOld() As String
            Get
                Return _FinalNameOld
            End Get
            Set(ByVal Value As String)
                _FinalNameOld = Value
            End Set
        End Property

        Private _FinalNameLong As String
        Public Property FinalNameLong() As String
            Get
                Return _FinalNameLong
            End Get
            Set(ByVal Value As String)
                _FinalNameLong = Value
            End Set
        End Property

        Private _FinalNameShort As String
        Public Property FinalNameShort() As String
            Get
                Return _FinalNameShort
            End Get
            Set(ByVal Value As String)
                _FinalNameShort = Value
            End Set
        End Property

        Private _Messregion As String
        Public Property Messregion() As String
            Get
                Return _Messregion
            End Get
            Set(ByVal Value As String)
                _Messregion = Value
            End Set
        End Property

        Private _Bereich As String
        Public Property Bereich() As String
            Get
                Return _Bereich
            End Get
            Set(ByVal Value As String)
                _Bereich = Value
            End Set
        End Property

        Private _Messpunktnummer As String
        Public Property Messpunktnummer() As String
            Get
                Return _Messpunktnummer
            End Get
            Set(ByVal Value As String)
                _Messpunktnummer = Value
            End Set
        End Property

        Private _strTyp As String
        Public Property strTyp() As String
            Get
                Return _strTyp
            End Get
            Set(ByVal Value As String)
                _strTyp = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' OneSNR has no Clone; its UID object is created at construction, so UID is not Nothing unless
    ''' a caller assigns Nothing.
    ''' </summary>
    <Serializable()>
    Public Class OneSNR

        Public Sub New()

        End Sub

        Private _Inline As String
        Public Property Inline() As String
            Get
                Return _Inline
            End Get
            Set(ByVal Value As String)
                _Inline = Value
            End Set
        End Property

        Private _TeilNr As String
        Public Property TeilNr() As String
            Get
                Return _TeilNr
            End Get
            Set(ByVal Value As String)
                _TeilNr = Value
            End Set
        End Property

        Private _UID As New UID
        Public Property UID() As UID
            Get
                Return _UID
            End Get
            Set(ByVal Value As UID)
                _UID = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' There is no explicit constructor, so all four tolerances start at 0 and all four texts start
    ''' as Nothing until they are set.
    ''' </summary>
    <Serializable()>
    Public Class oK701
        Implements ICloneable


#Region "Clone"
        ''' <summary>
        ''' The copy is independent because every field is either a String or a Double.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone
        End Function
#End Region


        Protected _OT_X As String
        Public Property OT_X() As String
            Get
                Return _OT_X
            End Get
            Set(ByVal value As String)
                ' Characters 2–8 of the text are parsed and scaled by 0.01. For example,
                ' "X+000150" gives "+000150", which becomes 1.5: the first character is the axis
                ' letter, the sign is kept. Text shorter than 8 characters raises ArgumentOutOfRangeException,
                ' Nothing raises NullReferenceException, and non-numeric text raises
                ' InvalidCastException. None is caught here.
                Dim tolx As String = value.Substring(1, 7)
                ' The tolerance is written before the text is stored, so a failed parse leaves
                ' both OT_X and OTol_X unchanged. A later direct assignment to OTol_X overrides
                ' the parsed value, and OT_X does not change to match it.
                OTol_X = CType(tolx, Double) * 0.01
                _OT_X = value
            End Set
        End Property
        Protected _OT_Y As String
        Public Property OT_Y() As String
            Get
                Return _OT_Y
            End Get
            Set(ByVal value As String)
                ' OT_Y uses the same characters 2–8 and the same 0.01 scale as OT_X, with the same
                ' exceptions. Because parsing comes first, a failure leaves both OT_Y and OTol_Y
                ' unchanged.
                Dim toly As String = value.Substring(1, 7)
                OTol_Y = CType(toly, Double) * 0.01
                _OT_Y = value
            End Set
        End Property
        Protected _OT_Z As String
        Public Property OT_Z() As String
            Get
                Return _OT_Z
            End Get
            Set(ByVal value As String)
                ' The same 7-character slice and 0.01 scale apply. For example, "Z-000020" gives
                ' "-000020", so OTol_Z becomes -0.2.
                Dim tolz As String = value.Substring(1, 7)
                OTol_Z = CType(tolz, Double) * 0.01
                _OT_Z = value
            End Set
        End Property
        Protected _OT_DUR_ABF_ABS As String
        Public Property OT_DUR_ABF_ABS() As String
            Get
                Return _OT_DUR_ABF_ABS
            End Get
            Set(ByVal value As String)
                ' This text feeds OTol_D, not a field with a matching name. For example,
                ' "D-000025" gives "-000025", so OTol_D becomes -0.25.
                Dim ToltD As String = value.Substring(1, 7)
                OTol_D = CType(ToltD, Double) * 0.01
                _OT_DUR_ABF_ABS = value
            End Set
        End Property
        ''' <summary>
        ''' OTol_X is 0 until OT_X is set or a value is assigned directly; it has no link back to
        ''' the text.
        ''' </summary>
        Protected _OTol_X As Double
        Public Property OTol_X() As Double
            Get
                Return _OTol_X
            End Get
            Set(ByVal value As Double)
                _OTol_X = value
            End Set
        End Property
        Protected _OTol_Y As Double
        Public Property OTol_Y() As Double
            Get
                Return _OTol_Y
            End Get
            Set(ByVal value As Double)
                _OTol_Y = value
            End Set
        End Property
        Protected _OTol_Z As Double
        Public Property OTol_Z() As Double
            Get
                Return _OTol_Z
            End Get
            Set(ByVal value As Double)
                _OTol_Z = value
            End Set
        End Property
        Protected _OTol_D As Double
        Public Property OTol_D() As Double
            Get
                Return _OTol_D
            End Get
            Set(ByVal value As Double)
                _OTol_D = value
            End Set
        End Property


    End Class
End Namespace
