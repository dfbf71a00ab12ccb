' Holds an editable model of one component definition XML document: an attribute group for the
' component itself and a key-sorted dictionary of compositor groups, one per contained control,
' converted to and from an XmlSerializer-generated object. Loading from a path, string or byte
' buffer deserializes into that object, and initializeFromXmlDef then fills the groups. ToStrXml,
' PrintToFile and Clone run the reverse through RenewSelfXml and getXmlComposedOf. Query methods
' scan compositors by Type, InsideControl and other attributes or passthrough properties.
' SortCompByFormula derives dependencies from formula text, stores reset lists as passthrough
' properties and returns the XML in dependency order.
Imports GalvaVik.Designer.Cdf
Imports GalvaVik.Designer.Cdf.Generated
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Xml.Schema
Imports System.IO
Imports System.ComponentModel
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Linq

Namespace Cdf
''' <summary>
''' Provides functionality to create / read Component definitions.
''' Client's of this class should acquire the appropriate type of 
''' ComponentDefinition (XPMType, Application) from CdmgrDatamodel.ComponentDefinitionManager.GetComponentDefinition.
''' </summary>
Public Class ComponentDefinition

  ''' <summary>
  ''' The generated serialization object. readCdf replaces it wholesale, and RenewSelfXml and the
  ''' ComposedOf assignments rebuild parts of it, so its Self and ComposedOf match the attribute
  ''' groups only right after one of those runs.
  ''' </summary>
  Private xmlComponentDefinition As Generated.ComponentDefinition
  ''' <summary>
  ''' Attribute group for the component itself. RenewSelfXml accepts only a fixed set of keys from
  ''' it and throws on any other key.
  ''' </summary>
  Private selfAttributeGroup As ComponentAttributeGroup
  ''' <summary>
  ''' Compositors keyed by name. As a SortedList it enumerates in key order, which sets the order of
  ''' every scan below and of ComposedOf when saving. Because the field is public, callers can
  ''' change it directly and skip the checks AddCompositor makes.
  ''' </summary>
  Public subComponentAttributeGroups As IDictionary = New SortedList(0)
  ''' <summary>
  ''' Set only by the path constructor. ToXPathDocument, the no-dependency branch of
  ''' SortCompByFormula and GetCdfPath read it. Clone and the other constructors leave it Nothing.
  ''' </summary>
  Private myCdfPath As String
  Const noOfRequiredAttributesForImage As Integer = 1

  ''' <summary>
  ''' Creates a ComponentDefinition with default properties.
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub New()
    ' The self group is created first with Me as its parent. Generator and Version are stamped so
    ' that a new definition serializes with them even if nothing is ever loaded.
    selfAttributeGroup = New ComponentAttributeGroup(Me)
    xmlComponentDefinition = New Generated.ComponentDefinition
    xmlComponentDefinition.Generator = "GalvaVik Designer"
    xmlComponentDefinition.Version = SharedUtils.GetVersionMajorMinorBuild()
  End Sub

  ''' <summary>
  ''' Creates a ComponentDefinition with correct properties.
  ''' Reads the Component definition file.
  ''' </summary>
  ''' <param name="cdfPath">Full path of the Component definition file.</param>
  ''' <remarks></remarks>
  Public Sub New(ByVal cdfPath As String)
    ' Generator and Version are not stamped here, because FromStrXml, through readCdf, replaces
    ' the generated object with the one read from the file, so the file's own values stand.
    myCdfPath = cdfPath
    Dim cdfstr As String = CacheUtilsCommon.GetFile(cdfPath)
    Me.FromStrXml(cdfstr)
  End Sub

  ''' <summary>
  ''' Creates a ComponentDefinition with the strings stuffed in the
  ''' Attribute groups.
  ''' </summary>
  ''' <param name="selfAttributes"></param>
  ''' <remarks></remarks>
  Public Sub New(ByVal selfAttributes As ComponentAttributeGroup)
    ' The group is used as passed; its parent link is set later, when RenewSelfXml runs during
    ' serialization.
    selfAttributeGroup = selfAttributes
    xmlComponentDefinition = New Generated.ComponentDefinition
    xmlComponentDefinition.Generator = "GalvaVik Designer"
    xmlComponentDefinition.Version = SharedUtils.GetVersionMajorMinorBuild()
  End Sub

  ''' <summary>
  ''' Recreates the xml generated data object from the attribute groups.
  ''' </summary>
  ''' <param name="selfAttributes">Attribute group for self</param>
  ''' <remarks>Because the Component definition is simply a bag of attributes, it dosnot track changes.
  ''' clients should query the specific attribute groups (self, subcomponent, pagedef for changes.
  ''' After fetching changes they can simply recreate the CDF object back with the attributegroups
  ''' </remarks>
  Public Sub RenewSelf(ByVal selfAttributes As ComponentAttributeGroup)
    ' Replaces the self group and at once rebuilds the generated Self from it; ComposedOf stays as
    ' it was until the next ToStrXml.
    selfAttributeGroup = selfAttributes
    RenewSelfXml()
  End Sub

  ''' <summary>
  ''' Attempts to load the file in a XmlDocument
  ''' </summary>
  ''' <param name="fInfo">File to check</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function IsFileOK(ByVal fInfo As System.IO.FileInfo) As Boolean
    ' A missing file is rejected before any read is attempted.
    If Not fInfo.Exists Then
      Return False
    End If

    Dim xmlBuffer As String
    Dim doc As XmlDocument
    Try
      xmlBuffer = CacheUtilsCommon.GetFile(fInfo.FullName)
      doc = New XmlDocument
      ' With no resolver, external DTDs and entities are not fetched while parsing.
      doc.XmlResolver = Nothing
      ' Any exception from reading or parsing returns False. Only well-formedness and the root
      ' name are checked here, not the schema.
      doc.LoadXml(xmlBuffer)
    Catch ex As Exception
      Return False
    End Try
    ' The root element name is compared ignoring case, so a lower-case componentdefinition root
    ' also passes.
    If Not doc Is Nothing AndAlso doc.DocumentElement IsNot Nothing AndAlso _
        doc.DocumentElement.Name.Equals("ComponentDefinition", StringComparison.InvariantCultureIgnoreCase) Then
      Return True
    End If
    Return False

  End Function

  Private Sub RenewSelfXml()
    ' The self group is re-parented first, since a group passed to the selfAttributes constructor
    ' or to RenewSelf may not yet point at Me.
    selfAttributeGroup.setParent(Me)
    ' A fresh SelfType discards every value from the previous build, so a key removed from the
    ' group also disappears from the output.
    xmlComponentDefinition.Self = New SelfType
    Dim selfAttributes As IDictionary = selfAttributeGroup.GetAttributes()
    Dim de As DictionaryEntry
    Dim e As IDictionaryEnumerator
    Dim key As String
    ' Type defaults to Unspecified, so a group without a Type key still serializes a defined
    ' value.
    xmlComponentDefinition.Self.Type = componentType.Unspecified
    e = selfAttributes.GetEnumerator
    While e.MoveNext()
      de = e.Current
      key = de.Key.ToString()
      ' Keys are matched case-sensitively, one branch per supported key; each recognized key
      ' copies the string form of its value onto the matching SelfType member.
      If (key = "Name") Then
        xmlComponentDefinition.Self.Name = de.Value.ToString()
      ElseIf (key = "Type") Then
        ' Type and SubType text go through converters into the schema enums rather than being
        ' copied as strings.
        xmlComponentDefinition.Self.Type = ComponentDefinitionRoutines.ConvertToComponentType(de.Value.ToString())
      ElseIf (key = "SubType") Then
        xmlComponentDefinition.Self.SubType = ComponentDefinitionRoutines.ConvertToComponentSubType(de.Value.ToString())
      ElseIf (key = "DisplayName") Then
        xmlComponentDefinition.Self.DisplayName = de.Value.ToString()
      ElseIf (key = "Layout") Then
        xmlComponentDefinition.Self.Layout = de.Value.ToString()
      ElseIf (key = "Description") Then
        xmlComponentDefinition.Self.Description = de.Value.ToString()
      ElseIf (key = "GenerateDirectory") Then
        xmlComponentDefinition.Self.GenerateDirectory = de.Value.ToString()
      ElseIf (key = "DeviceSize") Then
        xmlComponentDefinition.Self.DeviceSize = de.Value.ToString()
      ElseIf (key = "MenuType") Then
        xmlComponentDefinition.Self.MenuType = de.Value.ToString()
      ElseIf (key = "MenuOrientation") Then
        xmlComponentDefinition.Self.MenuOrientation = de.Value.ToString()
      ElseIf (key = "MasterLayout") Then
        xmlComponentDefinition.Self.MasterLayout = de.Value.ToString()
      ElseIf (key = "TopMasterLayout") Then
        xmlComponentDefinition.Self.TopMasterLayout = de.Value.ToString()
      ElseIf (key = "GenClassInterfaces") Then
        xmlComponentDefinition.Self.GenClassInterfaces = de.Value.ToString()
      ElseIf (key = "GenClassConstructorCode") Then
        xmlComponentDefinition.Self.GenClassConstructorCode = de.Value.ToString()
      ElseIf (key = "GenClassCustomCode") Then
        xmlComponentDefinition.Self.GenClassCustomCode = de.Value.ToString()
      ElseIf (key = "GenClassCustomCodeInSec1") Then
        xmlComponentDefinition.Self.GenClassCustomCodeInSec1 = de.Value.ToString()
      ElseIf (key = "ReadOnly") Then
        ' ReadOnly uses Boolean.Parse, which accepts True or False in any case, with surrounding
        ' spaces, and throws FormatException for any other text.
        xmlComponentDefinition.Self.ReadOnly = Boolean.Parse(de.Value.ToString())
      ElseIf (key = "LoginRequired") Then
        xmlComponentDefinition.Self.LoginRequired = de.Value.ToString()
      ElseIf (key = "CheckSum") Then
        xmlComponentDefinition.Self.CheckSum = de.Value.ToString()
      ElseIf (key = "MenuFileToHilite") Then
        xmlComponentDefinition.Self.MenuFileToHilite = de.Value.ToString()
      ElseIf (key = "MenuHiliteItem") Then
        xmlComponentDefinition.Self.MenuHiliteItem = de.Value.ToString()
      Else
        ' Any key outside this list, including one that differs only in case, aborts the build
        ' with ArgumentException. Adding a new self attribute therefore needs a branch here.
        Throw New ArgumentException("Attribute " + de.Key.ToString() + " on self is not supported")
      End If
    End While

    ' Event bindings live outside the attribute dictionary and are converted separately once the
    ' loop is done.
    xmlComponentDefinition.Self.EventBindings = _
        ComponentDefinitionRoutines.ConvertToXmlEventBindings(selfAttributeGroup.eventBindings)
  End Sub

  ''' <summary>
  ''' Converts each compositor, in the dictionary's key order, into its serializable form for
  ''' ComposedOf.
  ''' </summary>
  Private Function getXmlComposedOf() As ContainedComponentType()
    Dim se As IDictionaryEnumerator
    Dim de As DictionaryEntry
    Dim comps As ComponentAttributeGroup
    Dim xmlComps(subComponentAttributeGroups.Count) As ContainedComponentType
    Dim i As Integer
    i = 0
    se = subComponentAttributeGroups.GetEnumerator
    While se.MoveNext
      de = se.Current
      comps = CType(de.Value, ComponentAttributeGroup)
      xmlComps(i) = ComponentDefinitionRoutines.ConvertToXmlCompositor(comps)
      i = i + 1
    End While
    Return xmlComps
  End Function

  ''' <summary>
  ''' Does the same conversion as the overload above, but follows the order of comps. This is how
  ''' SortCompByFormula writes compositors in dependency order.
  ''' </summary>
  Private Function getXmlComposedOf(ByVal comps() As ComponentAttributeGroup) As ContainedComponentType()
    Dim comp As ComponentAttributeGroup
    Dim xmlComps(subComponentAttributeGroups.Count) As ContainedComponentType
    Dim i As Integer
    i = 0
    For Each comp In comps
      xmlComps(i) = ComponentDefinitionRoutines.ConvertToXmlCompositor(comp)
      i = i + 1
    Next
    Return xmlComps
  End Function

  ''' <summary>
  ''' A new self group replaces the old one, so self attributes set before a reload are dropped.
  ''' Compositors, by contrast, are added to the existing dictionary without clearing it.
  ''' </summary>
  Private Sub initializeFromXmlDef()
    selfAttributeGroup = New ComponentAttributeGroup(Me)
    ' Optional string members are copied only when present, so an absent member leaves no key at
    ' all rather than a key holding Nothing.
    If (xmlComponentDefinition.Self.Name IsNot Nothing) Then
      selfAttributeGroup.CreateOrUpdateAttribute("Name", xmlComponentDefinition.Self.Name)
    End If
    ' Type is always copied. SubType is copied only for Master components, so other types never
    ' gain a SubType key on load.
    selfAttributeGroup.CreateOrUpdateAttribute("Type", xmlComponentDefinition.Self.Type)
    If (xmlComponentDefinition.Self.Type = componentType.Master) Then
      selfAttributeGroup.CreateOrUpdateAttribute("SubType", xmlComponentDefinition.Self.SubType)
    End If

    If (xmlComponentDefinition.Self.Layout IsNot Nothing) Then
      selfAttributeGroup.CreateOrUpdateAttribute("Layout", xmlComponentDefinition.Self.Layout.ToString())
    End If
    If (xmlComponentDefinition.Self.GenerateDirectory IsNot Nothing) Then
      selfAttributeGroup.CreateOrUpdateAttribute("GenerateDirectory", xmlComponentDefinition.Self.GenerateDirectory.ToString())
    End If
    If (xmlComponentDefinition.Self.DeviceSize IsNot Nothing) Then
      selfAttributeGroup.CreateOrUpdateAttribute("DeviceSize", xmlComponentDefinition.Self.DeviceSize.ToString())
    End If
    If (xmlComponentDefinition.Self.DisplayName IsNot Nothing) Then
      selfAttributeGroup.CreateOrUpdateAttribute("DisplayName", xmlComponentDefinition.Self.DisplayName.ToString())
    End If
    If (xmlComponentDefinition.Self.Description IsNot Nothing) Then
      selfAttributeGroup.CreateOrUpdateAttribute("Description", xmlComponentDefinition.Self.Description)
    End If
    If (xmlComponentDefinition.Self.GenClassInterfaces IsNot Nothing) Then
      selfAttributeGroup.CreateOrUpdateAttribute("GenClassInterfaces", _
          xmlComponentDefinition.Self.GenClassInterfaces.ToString())
    End If
    If (xmlComponentDefinition.Self.GenClassConstructorCode IsNot Nothing) Then
      selfAttributeGroup.CreateOrUpdateAttribute("GenClassConstructorCode", _
          xmlComponentDefinition.Self.GenClassConstructorCode.ToString())
    End If
    If (xmlComponentDefinition.Self.GenClassCustomCode IsNot Nothing) Then
      selfAttributeGroup.CreateOrUpdateAttribute("GenClassCustomCode", _
          xmlComponentDefinition.Self.GenClassCustomCode.ToString())
    End If
    If (xmlComponentDefinition.Self.GenClassCustomCodeInSec1 IsNot Nothing) Then
      selfAttributeGroup.CreateOrUpdateAttribute("GenClassCustomCodeInSec1", _
          xmlComponentDefinition.Self.GenClassCustomCodeInSec1.ToString())
    End If
    If (xmlComponentDefinition.Self.LoginRequired IsNot Nothing) Then
      selfAttributeGroup.CreateOrUpdateAttribute("LoginRequired", _
          xmlComponentDefinition.Self.LoginRequired.ToString())
    End If
    If (xmlComponentDefinition.Self.CheckSum IsNot Nothing) Then
      selfAttributeGroup.CreateOrUpdateAttribute("CheckSum", _
          xmlComponentDefinition.Self.CheckSum.ToString())
    End If
    If (xmlComponentDefinition.Self.MasterLayout IsNot Nothing) Then
      selfAttributeGroup.CreateOrUpdateAttribute("MasterLayout", _
          xmlComponentDefinition.Self.MasterLayout.ToString())
    End If
    If (xmlComponentDefinition.Self.TopMasterLayout IsNot Nothing) Then
      selfAttributeGroup.CreateOrUpdateAttribute("TopMasterLayout", _
          xmlComponentDefinition.Self.TopMasterLayout.ToString())
    End If
    If (xmlComponentDefinition.Self.MenuType IsNot Nothing) Then
      selfAttributeGroup.CreateOrUpdateAttribute("MenuType", _
          xmlComponentDefinition.Self.MenuType.ToString())
    End If
    If (xmlComponentDefinition.Self.MenuFileToHilite IsNot Nothing) Then
      selfAttributeGroup.CreateOrUpdateAttribute("MenuFileToHilite", _
          xmlComponentDefinition.Self.MenuFileToHilite.ToString())
    End If
    If (xmlComponentDefinition.Self.MenuHiliteItem IsNot Nothing) Then
      selfAttributeGroup.CreateOrUpdateAttribute("MenuHiliteItem", _
          xmlComponentDefinition.Self.MenuHiliteItem.ToString())
    End If
    If (xmlComponentDefinition.Self.MenuOrientation IsNot Nothing) Then
      selfAttributeGroup.CreateOrUpdateAttribute("MenuOrientation", _
          xmlComponentDefinition.Self.MenuOrientation.ToString())
    End If

    ' ReadOnly is always present after a load, stored as the Boolean's text, True or False, which
    ' RenewSelfXml parses back.
    selfAttributeGroup.CreateOrUpdateAttribute("ReadOnly", _
          xmlComponentDefinition.Self.ReadOnly.ToString())

    If (xmlComponentDefinition.Self.EventBindings IsNot Nothing) Then
      ' Event bindings are replaced only when the XML has some; otherwise the group keeps whatever
      ' list its constructor gave it.
      selfAttributeGroup.eventBindings = ComponentDefinitionRoutines.ConvertFromXmlEventBindings(xmlComponentDefinition.Self.EventBindings)
    End If

    Dim xmlCompositors As ContainedComponentType()
    Dim contained As ContainedComponentType
    Dim newCompositor As ComponentAttributeGroup
    If (xmlComponentDefinition.ComposedOf IsNot Nothing) Then
      xmlCompositors = xmlComponentDefinition.ComposedOf
      ' Each contained control becomes an attribute group keyed by its XML Name. SortedList.Add
      ' throws ArgumentException on a name that is already present, whether it comes from a
      ' duplicate in the XML or from an earlier load into the same instance.
      For Each contained In xmlCompositors
        newCompositor = ComponentDefinitionRoutines.ConvertFromXmlCompositor(contained)
        ' The parent is set before insertion, so every loaded compositor refers back to this
        ' definition.
        newCompositor.setParent(Me)
        subComponentAttributeGroups.Add(contained.Name, newCompositor)
      Next
    End If
  End Sub

  ''' <summary>
  ''' Returns a clone of the component definition.
  ''' Assumes the xml serialized object set in RenewSelf takes all 
  ''' properties. This also assumes that Fromxml can read the xml data
  ''' returned by ToXml
  ''' </summary>
  ''' <remarks></remarks>
  Public Function Clone() As ComponentDefinition
    ' ToStrXml rebuilds the generated object first, so pending self and compositor edits become
    ' part of the copy.
    Dim xmlStr As String = ToStrXml()
    ' The copy starts empty, so initializeFromXmlDef adds compositors without key clashes. Its
    ' Generator and Version are overwritten by those in the XML, and its path stays Nothing.
    Dim newCdf As New ComponentDefinition()
    newCdf.FromStrXml(xmlStr)
    Return newCdf
  End Function

  Public Function IsCompositorExisting(ByVal compositorName As String) As Boolean
    ' The lookup uses the dictionary key, which is the name the compositor was added under.
    Return subComponentAttributeGroups.Contains(compositorName)
  End Function

  Public Function GetCompositors() As ComponentAttributeGroup()
    ' An upper bound of Count-1 gives an array of exactly Count entries, zero-length when there
    ' are no compositors; entries follow key order.
    Dim arr(subComponentAttributeGroups.Count - 1) As ComponentAttributeGroup
    Dim keyEnum As IEnumerator = subComponentAttributeGroups.Keys.GetEnumerator()
    Dim i As Integer = 0
    While (keyEnum.MoveNext())
      Dim compositorName As String = CStr(keyEnum.Current)
      arr(i) = CType(subComponentAttributeGroups(compositorName), ComponentAttributeGroup)
      i += 1
    End While
    Return arr
  End Function


  Public Function GetSubComponentAttributeGroups(ByVal xmlStr As String) As IDictionary
    Dim cdfReader As XmlTextReader = Nothing
    Try
      Dim myStringReader As New System.IO.StringReader(xmlStr)
      cdfReader = New XmlTextReader(myStringReader)
    Finally
      If Not IsNothing(cdfReader) Then
        cdfReader.Close()
      End If
    End Try

    Try
      Dim myStringReader As New System.IO.StringReader(xmlStr)
      cdfReader = New XmlTextReader(myStringReader)
      ' Deserializes with config set to True, then initializeFromXmlDef replaces the self group
      ' and adds the XML's compositors to those already held.
      readCdf(cdfReader, True)
    Finally
      cdfReader.Close()
    End Try

    initializeFromXmlDef()

    ' When the XML brings no ComposedOf entries and nothing was loaded before, this raises
    ' ArgumentException instead of returning an empty dictionary.
    If (subComponentAttributeGroups.Count = 0) Then
      Throw New ArgumentException("SubComponentAttributeGroups Doesnot contain ComponentAttributes")
    End If

    ' The live dictionary is returned, so changes made through it affect this definition.
    Return subComponentAttributeGroups
  End Function
  ''' <summary>
  ''' fetches a compositor for modification
  ''' </summary>
  ''' <param name="compositorName"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function GetCompositor(ByVal compositorName As String, Optional ByVal ignoreException As Boolean = False) As ComponentAttributeGroup
    ' With ignoreException a missing name yields Nothing; otherwise an ArgumentException names the
    ' missing compositor.
    If Not IsCompositorExisting(compositorName) Then
      If ignoreException Then
        Return Nothing
      Else
        Throw New ArgumentException("Compositor " + compositorName + " does not exist")
      End If
    End If
    ' The stored group instance is returned, so edits to it change this definition directly.
    Dim subCompDefinition As ComponentAttributeGroup = subComponentAttributeGroups.Item(compositorName)
    Return subCompDefinition
  End Function

  Public Function HasTableControl() As Boolean
    Dim se As IDictionaryEnumerator
    Dim de As DictionaryEntry
    Dim subCompDefinition As ComponentAttributeGroup

    ' Scans in key order and returns at the first compositor whose Type is exactly Table. When
    ' none matches, the function ends without a Return and yields False, the Boolean default.
    se = subComponentAttributeGroups.GetEnumerator
    While se.MoveNext
      de = se.Current
      subCompDefinition = CType(de.Value, ComponentAttributeGroup)
      If subCompDefinition.IsAttributePresent("Type") then
        If (subCompDefinition.GetAttribute("Type") = "Table") Then
          Return True
        End If
      End if
    End While

  End Function

  Public Function HasRecordControl() As Boolean
    Dim se As IDictionaryEnumerator
    Dim de As DictionaryEntry
    Dim subCompDefinition As ComponentAttributeGroup

    ' Same scan as HasTableControl, matching Type Record instead.
    se = subComponentAttributeGroups.GetEnumerator
    While se.MoveNext
      de = se.Current
      subCompDefinition = CType(de.Value, ComponentAttributeGroup)
      If subCompDefinition.IsAttributePresent("Type") then
        If (subCompDefinition.GetAttribute("Type") = "Record") Then
          Return True
        End If
      End if
    End While

  End Function

  Public Function IsSelfAttributeExisting(ByVal attrName As String) As Boolean
    ' Checks only the plain attribute dictionary of self, not passthrough properties.
    Return selfAttributeGroup.IsAttributePresent(attrName)
  End Function

  Public Function IsCompositorPassThroughAttributeExisting(ByVal compositorName As String, _
                                                           ByVal attrName As String) As Boolean
    ' Passthrough attributes are the group's properties, checked with IsPropertyExists.
    ' IsCompositorAttributeExisting below checks plain attributes instead; both throw for an
    ' unknown compositor.
    If Not IsCompositorExisting(compositorName) Then _
        Throw New ArgumentException("Compositor " + compositorName + " does not exist")

    Dim subCompDefinition As ComponentAttributeGroup = subComponentAttributeGroups.Item(compositorName)
    Return subCompDefinition.IsPropertyExists(attrName)
  End Function

  Public Function IsCompositorAttributeExisting(ByVal compositorName As String, _
                                                           ByVal attrName As String) As Boolean
    If Not IsCompositorExisting(compositorName) Then _
        Throw New ArgumentException("Compositor " + compositorName + " does not exist")

    Dim subCompDefinition As ComponentAttributeGroup = subComponentAttributeGroups.Item(compositorName)
    Return subCompDefinition.IsAttributePresent(attrName)
  End Function


  Public Function SelectCompositors(ByVal queryAttributes As IList) As IList

    ' Passing Nothing selects every compositor, in key order. An empty list does the same, because
    ' the inner loop never runs and addComponent stays True.
    If (queryAttributes Is Nothing) Then
      Dim selComps As New ArrayList(subComponentAttributeGroups.Count)
      Dim enumComps As IDictionaryEnumerator = subComponentAttributeGroups.GetEnumerator
      While enumComps.MoveNext
        Dim crtcomp As DictionaryEntry = enumComps.Current
        selComps.Add(crtcomp.Value)
      End While
      Return selComps
    End If
    Dim aryRetCollection As New ArrayList(0)
    Dim compEnum As IDictionaryEnumerator = subComponentAttributeGroups.GetEnumerator
    While compEnum.MoveNext
      Dim crtcomp As DictionaryEntry = compEnum.Current
      Dim attrGroup As ComponentAttributeGroup = crtcomp.Value
      Dim addComponent As Boolean = True
      Dim queryAttr As ComponentDefinitionTypes.NameValuePair
      ' Every query pair must match. Plain attributes are checked before passthrough properties,
      ' so a name present as both is judged by the attribute alone. String.Equals compares
      ' ordinally and case-sensitively.
      For Each queryAttr In queryAttributes
        If (attrGroup.IsAttributePresent(queryAttr.Name)) Then
          Dim attrVal As String = attrGroup.GetAttribute(queryAttr.Name)
          ' An attribute that is present but whose value is Nothing counts as a match, not a
          ' mismatch.
          If Not attrVal Is Nothing Then
            If Not attrVal.Equals(queryAttr.Value) Then
              addComponent = False
              Exit For
            End If
          End If
          ' if one of the properties dosnot match then we dont need to scan through the
          ' the remaining attributes.
        ElseIf (attrGroup.IsPropertyExists(queryAttr.Name)) Then
          Dim propVal As String = attrGroup.GetProperty(queryAttr.Name).Value
          If Not propVal Is Nothing Then
            If Not propVal.Equals(queryAttr.Value) Then
              addComponent = False
              Exit For
            End If
          End If

        Else
          ' A name found neither as an attribute nor as a property excludes the compositor.
          ' Example: the query Type=Table plus InsideControl=Main keeps only the tables whose
          ' InsideControl is Main.
          addComponent = False
          Exit For
        End If
      Next
      If addComponent Then
        aryRetCollection.Add(attrGroup)
      End If
    End While
    Return aryRetCollection
  End Function

  Public Function ToStrXml() As String
    ' The writer sits on a StringWriter. XmlWriter.Create ignores the settings' Encoding for a
    ' TextWriter, so the declaration names the StringWriter's UTF-16 encoding, which PrintToFile
    ' later replaces.
    Dim cdfString As New System.IO.StringWriter()
    Dim writerSettings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings()
    writerSettings.Encoding = New System.Text.UTF8Encoding()
    Dim cdfWriter As XmlWriter = XmlWriter.Create(cdfString, writerSettings)
    Dim xmlCdfSerializer As XmlSerializer = New XmlSerializer(GetType(Generated.ComponentDefinition))

    ' Both halves of the generated object are rebuilt before serializing, so the XML reflects the
    ' current attribute groups. RenewSelfXml can throw ArgumentException or FormatException for
    ' unsupported or malformed self attributes.
    RenewSelfXml()
    xmlComponentDefinition.ComposedOf = getXmlComposedOf()

    xmlCdfSerializer.Serialize(cdfWriter, xmlComponentDefinition)
    ' Flushing and closing the XmlWriter pushes all buffered output into the StringWriter before
    ' its text is read.
    cdfWriter.Flush()
    cdfWriter.Close()
    Dim sb As StringBuilder = cdfString.GetStringBuilder()
    cdfString.Flush()
    cdfString.Close()
    Return sb.ToString()
  End Function

  Public Function ToStrXml(ByVal comps() As ComponentAttributeGroup) As String
    ' Works like the parameterless ToStrXml, except that ComposedOf is written from comps in the
    ' given order. The held generated object keeps that ComposedOf afterwards.
    Dim cdfString As New System.IO.StringWriter()
    Dim writerSettings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings()
    writerSettings.Encoding = New System.Text.UTF8Encoding()
    Dim cdfWriter As XmlWriter = XmlWriter.Create(cdfString, writerSettings)
    Dim xmlCdfSerializer As XmlSerializer = New XmlSerializer(GetType(Generated.ComponentDefinition))

    RenewSelfXml()
    xmlComponentDefinition.ComposedOf = getXmlComposedOf(comps)

    xmlCdfSerializer.Serialize(cdfWriter, xmlComponentDefinition)
    cdfWriter.Flush()
    cdfWriter.Close()
    Dim sb As StringBuilder = cdfString.GetStringBuilder()
    cdfString.Flush()
    cdfString.Close()
    Return sb.ToString()
  End Function

  Public Function ToXPathDocument() As XPath.XPathDocument

    Dim cdfXpathDoc As XPath.XPathDocument
    ' Reads the file at myCdfPath, not the in-memory model, so edits that were never written are
    ' absent. The path exists only when the instance came from the path constructor.
    cdfXpathDoc = New XPath.XPathDocument(myCdfPath)
    Return cdfXpathDoc
  End Function

  ''' <summary>
  ''' Returns every control reachable from ctrlName in the dependOn map, depth first, with each
  ''' direct dependent before its own dependents. Returns an empty list when the map is Nothing or
  ''' has no entry for ctrlName. An entry naming ctrlName itself is skipped. Example: A→[B] and
  ''' B→[C] give [B, C] for A. Each control is listed once, so a cycle such as A→[B], B→[A] ends.
  ''' </summary>
  Public Function RecursivelyFindDependentControls(ByVal ctrlName As String, ByVal dependOn As Dictionary(Of String, List(Of String)), Optional ByVal returnList As List(Of String) = Nothing) As List(Of String)
    If returnList Is Nothing Then returnList = New List(Of String)
    If dependOn Is Nothing OrElse Not dependOn.ContainsKey(ctrlName) Then Return returnList

    For Each dependentCtrl As String In dependOn.Item(ctrlName)
      If dependentCtrl <> ctrlName AndAlso Not returnList.Contains(dependentCtrl) Then  'there could be three admned controls that are dependent on each other.'
        returnList.Add(dependentCtrl)
        RecursivelyFindDependentControls(dependentCtrl, dependOn, returnList)
      End If
    Next

    Return returnList
  End Function
  Public Function SortCompByFormula() As XPath.XPathDocument
    ' dependsOn maps each compositor name to the names its formulas reference; dependentOnMe is
    ' the reverse map, from a name to the compositors that reference it. Both first get an empty
    ' list for every compositor, so lookups by compositor name always succeed.
    Dim dependsOn As New Dictionary(Of String, List(Of String))
    Dim dependentOnMe As New Dictionary(Of String, List(Of String))
    Dim dependencyFound As Boolean
    Dim itemsInModel As New List(Of String)  'We add the repeating item containers to the model so that we can sort it by formula'
    Dim xpathDocSorted As XPath.XPathDocument

    For Each compositor As ComponentAttributeGroup In Me.subComponentAttributeGroups.Values  'create two hashtables, one to mark all the dependent controls (value) for each control (key)
      ' Dictionary.Add throws ArgumentException if two compositors share a Name, because
      ' dictionary keys must be unique.
      dependsOn.Add(compositor.Name, New List(Of String))
      dependentOnMe.Add(compositor.Name, New List(Of String))
    Next
    ' dependencyFound decides the result. False returns the file at myCdfPath unchanged; True
    ' rebuilds the XML in sorted order and sets the reset passthroughs.
    dependencyFound = False
    For Each compositor As ComponentAttributeGroup In Me.subComponentAttributeGroups.Values  'find dependencies among the controls by formula or formula search
      ' Chart controls are skipped entirely, so their own formulas add no edges.
      If Not compositor.IsChartControl Then

        ' InsideControl defaults to empty text, so a top-level control's patterns get no prefix.
        Dim insideCtrl As String = compositor.GetAttribute("InsideControl", "")
        Dim insideCtrlName = insideCtrl
        ' For a control inside an item template, the formula prefix becomes the container name
        ' plus Row; for example, Orders becomes OrdersRow.
        If compositor.InsideItemTemplate Then
          insideCtrlName = insideCtrlName + "Row"
        End If

        ' regfmla matches the prefix, a dot, a word and another dot. For the prefix OrdersRow, the
        ' text OrdersRow.Qty.Value yields the match OrdersRow.Qty. and the prefix is inserted as
        ' regex text. With an empty prefix, any .word. sequence matches.
        Dim regfmla As String = insideCtrlName + "\.\w+\."
        ' In VB a doubled quote inside a string is one quote character, so regsrch matches the
        ' prefix, a dot, a method name and a quoted word in parentheses, such as
        ' Orders.Search("Qty"), with spaces allowed inside the parentheses.
        Dim regsrch As String = insideCtrl + "\.\w+\(\s*\""\w+\""\s*\)"  'searchvalue("ABC") or field(x,y).Search("ABC")'
        If compositor.InsideItemTemplate Then
          regsrch = insideCtrl + "Row\.\w+\(\s*\""\w+\""\s*\)" 'Field.Search("ABC")'
        End If
        ' regextractctrl picks out each double-quoted word from a regsrch match.
        Dim regextractctrl As String = "\""\w+\"""

        For Each de As DictionaryEntry In compositor.PassthroughList
          ' Only passthrough entries whose key contains Formula, in any case, are scanned;
          ' DisplayFormula and formula both qualify.
          If de.Key.ToString.IndexOf("Formula", StringComparison.OrdinalIgnoreCase) >= 0 Then
            Dim myPassthroughValue As PassthroughValue = de.Value
            Dim mystr As String = myPassthroughValue.Value
            Dim matchesFmla As MatchCollection = Regex.Matches(mystr, regfmla)
            For Each matchFmla As Match In matchesFmla
              ' The match with its prefix removed and dots trimmed is the referenced name:
              ' OrdersRow.Qty. becomes .Qty. and then Qty.
              Dim controlName As String = matchFmla.Value.Substring(insideCtrlName.Length).Trim(CType(".", Char))
              ' The referring compositor always has a dependsOn entry, so every referenced name is
              ' recorded there, even one that is not a compositor. dependentOnMe gains an entry
              ' only for names that are compositors.
              If dependsOn.ContainsKey(compositor.Name) AndAlso Not dependsOn.Item(compositor.Name).Contains(controlName) Then
                dependsOn.Item(compositor.Name).Add(controlName)
                ' Any new edge, in either map, marks that sorting is needed.
                dependencyFound = True
              End If
              If dependentOnMe.ContainsKey(controlName) AndAlso Not dependentOnMe.Item(controlName).Contains(compositor.Name) Then
                dependentOnMe.Item(controlName).Add(compositor.Name)
                dependencyFound = True
              End If
            Next
          End If
        Next

        'Find dependencies among the controls by formula search 
        If Not (compositor.QueryDefinition Is Nothing) Then
          If Not (compositor.QueryDefinition.whereClauses Is Nothing) Then
            ' Where clauses are Hashtables. Only those whose Operand.Type is exactly Formula and
            ' that carry an Operand.Value are scanned, using the same regfmla pattern as
            ' passthrough formulas.
            For Each whereClause As Hashtable In compositor.QueryDefinition.whereClauses.Values
              If Not (whereClause("Operand.Type") Is Nothing) AndAlso _
                  whereClause("Operand.Type").ToString = _
                  "Formula" AndAlso _
                  Not (whereClause("Operand.Value") Is Nothing) Then
                Dim operandValue As String = whereClause("Operand.Value").ToString
                Dim matchesSrch As MatchCollection = Regex.Matches(operandValue, regfmla)
                For Each matchSrch As Match In matchesSrch
                  Dim controlName As String = matchSrch.Value.Substring(insideCtrlName.Length).Trim(CType(".", Char))
                  If dependsOn.ContainsKey(compositor.Name) AndAlso Not dependsOn.Item(compositor.Name).Contains(controlName) Then
                    dependsOn.Item(compositor.Name).Add(controlName)
                    dependencyFound = True
                  End If
                  If dependentOnMe.ContainsKey(controlName) AndAlso Not dependentOnMe.Item(controlName).Contains(compositor.Name) Then
                    dependentOnMe.Item(controlName).Add(compositor.Name)
                    dependencyFound = True
                  End If
                Next
              End If
            Next
          End If
        End If

        'Find dependencies among repeating controls that are searching another control inside row templated container.
        If compositor.InsideControl <> "" AndAlso IsCompositorExisting(compositor.InsideControl) Then 'search within a row data bound container
          ' This pass runs only for controls whose InsideControl names an existing compositor. It
          ' rescans their formula passthroughs with regsrch.
          For Each de As DictionaryEntry In compositor.PassthroughList
            If de.Key.ToString.IndexOf("Formula", StringComparison.OrdinalIgnoreCase) >= 0 Then
              Dim myPassthroughValue As PassthroughValue = de.Value
              Dim mystr As String = myPassthroughValue.Value
              ' Every quoted word inside each regsrch match is taken as a control name;
              ' OrdersRow.Search("Qty") yields Qty.
              Dim matchesFmla As MatchCollection = Regex.Matches(mystr, regsrch)
              For Each matchSrch As Match In matchesFmla
                Dim matchArgs As MatchCollection = Regex.Matches(matchSrch.Value, regextractctrl)
                For Each matcharg As Match In matchArgs
                  Dim controlName As String = matcharg.Value.Trim(CType("""", Char))
                  ' dependsOn always holds this compositor's key. As above, a quoted name that is
                  ' not a compositor, such as a searched value, enters only the dependsOn list.
                  If Not dependsOn.Item(compositor.Name).Contains(controlName) Then
                    dependsOn.Item(compositor.Name).Add(controlName)
                    dependencyFound = True
                  End If
                  If dependentOnMe.ContainsKey(controlName) AndAlso Not dependentOnMe.Item(controlName).Contains(compositor.Name) Then
                    dependentOnMe.Item(controlName).Add(compositor.Name)
                    dependencyFound = True
                  End If
                  ' Controls found by this search pass are remembered in itemsInModel for the
                  ' row-data-bind reset lists built further down.
                  If Not itemsInModel.Contains(compositor.Name) Then itemsInModel.Add(compositor.Name)
                Next
              Next
            End If
          Next
        End If
      End If
    Next
    If dependencyFound Then 'check for existence of circular dependency'
      Dim ctrlToRemove As List(Of String)
      Dim ctrlAdded As Hashtable = New Hashtable()
      Dim dependenciesAdded As Boolean
      Dim newDependsOn As List(Of String)
      Dim orderedList As New List(Of ComponentAttributeGroup)  'to store components in order'

      ' The ordering is a topological sort done in repeated passes over dependsOn. Each pass adds
      ' every compositor not yet added whose referenced names have all been added already,
      ' including those added earlier in the same pass.
      Dim dependsOnEnum As IDictionaryEnumerator = CType(dependsOn.GetEnumerator, IDictionaryEnumerator)
      ' Example: B references A and C references B. If a pass meets C, then B, then A, it adds
      ' only A; the next pass adds B, and the third adds C, giving A, B, C.
      While orderedList.Count < subComponentAttributeGroups.Count

        Dim ctrlAddedInPass As Boolean = False
        dependsOnEnum.Reset()
        While dependsOnEnum.MoveNext()
          Dim ctrl As String = dependsOnEnum.Key.ToString()
          If Me.IsCompositorExisting(ctrl) AndAlso Not ctrlAdded.ContainsKey(ctrl) Then
            dependenciesAdded = True
            newDependsOn = CType(dependsOnEnum.Value, List(Of String))
            For Each myCtrl As String In newDependsOn
              ' A referenced name that is not a compositor never enters ctrlAdded. The control
              ' that references it is therefore never added here and falls to the tail below, just
              ' like a member of a cycle.
              If Not ctrlAdded.ContainsKey(myCtrl) Then
                dependenciesAdded = False
                'handles cyclic dependency - if has anyone to be found is not in the list, don't add, treat as dead control'
              End If
            Next
            If dependenciesAdded Then
              ctrlAdded.Add(ctrl, Nothing)
              orderedList.Add(GetCompositor(ctrl))
              ctrlAddedInPass = True  'mark false when there is an infinite cyclic dependency and we are not able to add anymore controls even after looping through all'
            End If
          End If
        End While
        ' The loop stops when a whole pass adds nothing, which happens with a cycle such as A
        ' referencing B and B referencing A.
        If Not ctrlAddedInPass Then 'true only when there is no infinite cyclic dependency and if there is a control added during looping through'
          Exit While
        End If
      End While
      ' Compositors that were left unordered are appended in key order, so the final list holds
      ' every compositor exactly once.
      If orderedList.Count < subComponentAttributeGroups.Count Then 'if the ones ordered does not contain all the compositors, add the remaining in the end.
        For Each compAG As ComponentAttributeGroup In subComponentAttributeGroups.Values
          If Not ctrlAdded.ContainsKey(compAG.Name) Then
            ctrlAdded.Add(compAG.Name, Nothing)
            orderedList.Add(compAG)
          End If
        Next
      End If

      For Each compositor As ComponentAttributeGroup In subComponentAttributeGroups.Values
        'Set the InternalUse:ControlsToResetAfterPostBack passthrough property.'
        ctrlToRemove = RecursivelyFindDependentControls(compositor.Name, dependentOnMe)
        ' Each compositor gets the comma-joined names of all controls that reference it directly
        ' or transitively. If B references A and C references B, A gets B,C. Compositors with no
        ' dependents are not touched, so a value from an earlier run stays.
        If ctrlToRemove.Count > 0 Then
          compositor.CreateOrUpdatePassthroughAttribute("InternalUse:ControlsToResetAfterPostBack", String.Join(",", ctrlToRemove.ToArray))
          For Each ctrlname As String In ctrlToRemove
            If IsCompositorExisting(ctrlname) Then
              Dim ctrl As ComponentAttributeGroup = GetCompositor(ctrlname, False)
              ' ResetFormulaControlOnChange is set to True on an item-template compositor as soon
              ' as one of its dependents lies outside the template. The loop stops at the first
              ' such dependent.
              If Not ctrl.InsideItemTemplate AndAlso compositor.InsideItemTemplate Then
                compositor.CreateOrUpdatePassthroughAttribute("InternalUse:ResetFormulaControlOnChange", "True")
                Exit For
              End If
            End If
          Next
        End If
      Next
      ' tableCtrls maps each Table compositor to the controls to reset after one of its rows is
      ' data bound.
      Dim tableCtrls As New Dictionary(Of String, List(Of String))

      For Each compositor As ComponentAttributeGroup In subComponentAttributeGroups.Values
        If compositor.Type = "Table" Then  'get the table controls only
          'initializes the control to reset for table controls
          tableCtrls.Add(compositor.Name, New List(Of String))
        End If
      Next

      ' For each control found by the search pass whose container is a table, the table's list
      ' gets that control first, then its transitive dependents, without duplicates.
      For Each strItem As String In itemsInModel 'put the items into tableCtrls according to the tables that they belong to'
        If Me.IsCompositorExisting(strItem) Then
          Dim compAG As ComponentAttributeGroup = Me.GetCompositor(strItem, False)
          If compAG.InsideControl <> "" AndAlso tableCtrls.ContainsKey(compAG.InsideControl) Then
            'ensures that the table casting current control is always at the first index'
            If Not tableCtrls.Item(compAG.InsideControl).Contains(strItem) Then
              tableCtrls.Item(compAG.InsideControl).Add(strItem) 
            End If
            'add those controls which cast off control inside tables
            ctrlToRemove = RecursivelyFindDependentControls(strItem, dependentOnMe)
            For Each strCtrl As String In ctrlToRemove
              If Not tableCtrls.Item(compAG.InsideControl).Contains(strCtrl) Then
                tableCtrls.Item(compAG.InsideControl).Add(strCtrl)
              End If
            Next
          End If
        End If
      Next

      For Each kvTable As KeyValuePair(Of String, List(Of String)) In tableCtrls
        Dim compAG As ComponentAttributeGroup = Me.GetCompositor(kvTable.Key, False)
        ' Every table gets this passthrough, set to an empty string when nothing was collected for
        ' it.
        compAG.CreateOrUpdatePassthroughAttribute("InternalUse:ControlsToResetAfterRowDataBind", String.Join(",", kvTable.Value.ToArray))
      Next

      ' Serializes with compositors in orderedList order, so controls come after those they depend
      ' on wherever the sort could place them. The passthrough values set above are included.
      Dim sr As New StringReader(Me.ToStrXml(orderedList.ToArray()))
      xpathDocSorted = New XPath.XPathDocument(sr)
    Else  'No dependency found'
      ' With no dependency found, the document is read from the file at myCdfPath. In-memory edits
      ' are therefore not reflected, and the instance must have been loaded from a path.
      xpathDocSorted = New XPath.XPathDocument(myCdfPath)
    End If

    Return xpathDocSorted
  End Function
  Public Sub FromStrXml(ByVal xmlStr As String)
    ' Deserializes xmlStr into the generated object, then rebuilds the attribute groups from it. A
    ' deserialization failure surfaces as an InvalidOperationException from readCdf.
    Dim cdfReader As XmlTextReader = Nothing
    Try
      Dim myStringReader As New System.IO.StringReader(xmlStr)
      cdfReader = New XmlTextReader(myStringReader)
      readCdf(cdfReader)
    Finally
      cdfReader.Close()
    End Try

    ' Compositors are added to the existing dictionary, so calling this on an instance that
    ' already holds the same names throws ArgumentException.
    initializeFromXmlDef()
  End Sub

  Public Function GetCompDefFromXMLStr(ByVal xmlStr As String) As ComponentDefinition
    ' Builds a separate ComponentDefinition from the XML without changing this one. Only
    ' compositors and the page definition are carried over, so the result has default self
    ' attributes and a Nothing path.
    Dim myCompDefinition As ComponentDefinition
    Dim cdfReader As XmlTextReader = Nothing
    Dim xmlCdfSerializer As XmlSerializer
    Dim tmpPageDef As String
    Dim cdfDef As Generated.ComponentDefinition
    tmpPageDef = GetPageDefinition()
    Try
      Dim myStringReader As New System.IO.StringReader(xmlStr)
      cdfReader = New XmlTextReader(myStringReader)
      ' The resolver is cleared so no external resources are fetched during deserialization.
      cdfReader.XmlResolver = Nothing
      xmlCdfSerializer = New XmlSerializer(GetType(Generated.ComponentDefinition))
      cdfDef = CType(xmlCdfSerializer.Deserialize(cdfReader), Generated.ComponentDefinition)
      myCompDefinition = GetCompDefinition(cdfDef)
    Finally
      cdfReader.Close()
      xmlCdfSerializer = Nothing
    End Try

    Return myCompDefinition
  End Function

  Private Function GetCompDefinition(ByVal genDefinition As Generated.ComponentDefinition) As ComponentDefinition
    Dim myCompDefinition As New ComponentDefinition()
    Dim tmpPageDef As String
    Dim xmlCompositors As ContainedComponentType()
    Dim contained As ContainedComponentType
    Dim newCompositor As ComponentAttributeGroup
    If (genDefinition.ComposedOf IsNot Nothing) Then
      xmlCompositors = genDefinition.ComposedOf
      For Each contained In xmlCompositors
        newCompositor = ComponentDefinitionRoutines.ConvertFromXmlCompositor(contained)
        'Check if New Compositor contains controls with same name, add only if no duplicate control name else ignore the compositor
        If Not (myCompDefinition.IsCompositorExisting(newCompositor.GetAttribute("Name", Nothing))) Then
          ' AddCompositor also sets the parent and throws for a compositor whose Type is Page.
          myCompDefinition.AddCompositor(newCompositor.GetAttribute("Name", Nothing), newCompositor)
        End If
      Next
    End If
    tmpPageDef = genDefinition.PageDefinition
    ' The page text is stored as read, without adding CDATA markers.
    myCompDefinition.SetPageDefinition(tmpPageDef, False)
    Return myCompDefinition
  End Function

  Public Sub PrintToFile(ByVal filePath As String)

    ' The Version string is parsed before anything is written, so unparsable version text throws
    ' and no file is produced.
    Dim versionInDoc As Version = New Version(xmlComponentDefinition.Version)
    Dim cdfStr As String = ToStrXml()
    Dim doc As New XmlDocument()
    doc.LoadXml(cdfStr)
    Dim node As XmlNode

    ' The serializer's declaration is replaced by one stating version 1.0, UTF-8 and standalone
    ' no. Exit For is needed because the node collection was just changed under the loop.
    For Each node In doc.ChildNodes
      If node.NodeType = XmlNodeType.XmlDeclaration Then
        doc.RemoveChild(node)
        doc.InsertBefore(doc.CreateXmlDeclaration("1.0", "UTF-8", "no"), doc.DocumentElement)
        Exit For
      End If
    Next

    SharedUtils.WriteXmlFile(filePath, doc)

    Dim myVersion As ComponentDefinition = Nothing

    ' Reading the written file back runs it through the path constructor, so a file that cannot be
    ' deserialized raises an exception here.
    If File.Exists(filePath) Then myVersion = New ComponentDefinition(filePath)
  End Sub


  Public Function FromXml(ByVal xmlBuffer As Byte()) As String
    ' The buffer is read twice. Validation consumes the first reader, so a new stream and reader
    ' are made for deserialization.
    Dim cdfMemstream As MemoryStream = New MemoryStream(xmlBuffer)
    Dim cdfReader As XmlTextReader = New XmlTextReader(cdfMemstream)

    ' Let's try to validate the schema... if this throws, the user will have to deal with it
    ' as an invalid file.
    validateCdf(cdfReader)
    cdfReader.Close()
    cdfMemstream.Close()

    ' OK... seems like we can read this file. Let's make the whole thing now.
    cdfMemstream = New MemoryStream(xmlBuffer)
    cdfReader = New XmlTextReader(cdfMemstream)
    ' Only data that passed schema validation reaches readCdf and initializeFromXmlDef.
    readCdf(cdfReader)
    cdfReader.Close()
    cdfMemstream.Close()

    initializeFromXmlDef()

    ' The return value is always empty; failures are reported only through exceptions.
    Return ""
  End Function


  ''' <summary>
  ''' A cached schema shared by all instances. The first validation loads it from the designer's XML
  ''' folder, and later validations reuse it.
  ''' </summary>
  Private Shared _CdfSchema As XmlSchema = Nothing
  Private Function validateCdf(ByVal xmlReader As XmlTextReader) As String
    Dim validatorReader As XmlReader
    Dim xvrName As String
    xmlReader.XmlResolver = Nothing
    ' The schema is given through the settings: an XmlValidatingReader over a reader without a
    ' resolver never loads the schema of the document's namespace, and so validates nothing.
    Dim validatorSettings As New XmlReaderSettings()
    validatorSettings.ValidationType = ValidationType.Schema
    If IsNothing(_CdfSchema) Then
      ' Schemas.Add returns the schema it added, and that object is what gets cached.
      _CdfSchema = validatorSettings.Schemas.Add("http://www.galvavik.com/designer", _
        SharedUtils.GetDesignerPath("XML", "CdfSchema.xsd"))
    Else
      validatorSettings.Schemas.Add(_CdfSchema)
    End If
    validatorReader = XmlReader.Create(xmlReader, validatorSettings)
    Try
      ' Reading to the end drives validation. With no ValidationEventHandler set, schema errors
      ' throw instead of being raised as events, and warnings pass silently.
      While validatorReader.Read
        xvrName = validatorReader.Name
      End While
    Catch xcp As Exception
      Dim errMsg As String = xcp.Message
      ' Any failure, whether from validation or parsing, becomes an InvalidOperationException
      ' carrying only the message; the original exception is not attached as an inner exception.
      Throw New InvalidOperationException(errMsg)
    Finally
      validatorReader.Close()
    End Try
    Return ""
  End Function

  Private Sub readCdf(ByVal cdfReader As XmlTextReader, Optional ByVal config As Boolean = False)
    Dim xmlCdfSerializer As XmlSerializer
    ' With the resolver cleared, deserialization fetches no external DTDs or entities.
    cdfReader.XmlResolver = Nothing
    Try
      If config Then
        'No Conversions of ComponentDefinition class for Component Configuration
        xmlCdfSerializer = New XmlSerializer(GetType(Generated.ComponentDefinition))
        Me.xmlComponentDefinition = CType(xmlCdfSerializer.Deserialize(cdfReader), Generated.ComponentDefinition)
      Else
        xmlCdfSerializer = New XmlSerializer(GetType(Generated.ComponentDefinition))
        Me.xmlComponentDefinition = CType(xmlCdfSerializer.Deserialize(cdfReader), Generated.ComponentDefinition)
      End If
    Catch ex As Exception
      Dim errStr As String = ex.Message
      ' Deserialization errors are rethrown as InvalidOperationException with the message only.
      ' The assignment happens only after Deserialize returns, so the previous generated object
      ' stays in place when it fails.
      Throw New InvalidOperationException(errStr)
    Finally
      xmlCdfSerializer = Nothing
    End Try
  End Sub

  ''' <summary>
  ''' Extracts the page definition string from the generated types.
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Function GetPageDefinition() As String
    ' Returns Nothing when there is no page definition. Otherwise every CDATA start and end marker
    ' is removed wherever it occurs, so <![CDATA[<page/>]]> becomes <page/>.
    If (Not xmlComponentDefinition Is Nothing) AndAlso _
       (Not xmlComponentDefinition.PageDefinition Is Nothing) Then
      Dim tmp As String = xmlComponentDefinition.PageDefinition
      tmp = tmp.Replace("<![CDATA[", "")
      tmp = tmp.Replace("]]>", "")
      Return tmp
    Else
      Return Nothing
    End If
  End Function

  ''' <summary>
  ''' Returns the attribute groups for Panels (tables/records).
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks>Attribute groups that have 'Table' or 'Record' on the 'Type' attribute</remarks>
  Function GetPanels() As ComponentAttributeGroup()
    ' Collects Table and Record compositors in key order. Type is compared exactly, so other
    ' casing does not count.
    Dim panelsList As New ArrayList()
    Dim attrGroup As ComponentAttributeGroup
    For Each attrGroup In subComponentAttributeGroups.Values
      If (attrGroup.GetAttribute("Type") = "Table") OrElse _
         (attrGroup.GetAttribute("Type") = "Record") Then
        panelsList.Add(attrGroup)
      End If
    Next
    Return CType(panelsList.ToArray(GetType(ComponentAttributeGroup)), ComponentAttributeGroup())
  End Function

  Function GetPanelNames() As List(Of String)
    ' Same selection as GetPanels, but returns the compositor names.
    Dim panelsList As New List(Of String)
    Dim attrGroup As ComponentAttributeGroup
    For Each attrGroup In subComponentAttributeGroups.Values
      If (attrGroup.GetAttribute("Type") = "Table") OrElse _
         (attrGroup.GetAttribute("Type") = "Record") Then
        panelsList.Add(attrGroup.Name)
      End If
    Next
    Return panelsList
  End Function

  Function GetFieldValues(ByVal panelControlName As String) As ComponentAttributeGroup()
    Dim fieldList As New ArrayList()
    Dim attrGroup As ComponentAttributeGroup
    ' An empty panel name returns an empty array at once. Otherwise the result is the FieldValue
    ' compositors whose InsideControl equals the name.
    If panelControlName = "" Then Return CType(fieldList.ToArray(GetType(ComponentAttributeGroup)), ComponentAttributeGroup())
    For Each attrGroup In subComponentAttributeGroups.Values
      If (attrGroup.GetAttribute("Type") = "FieldValue" AndAlso _
          attrGroup.GetAttribute("InsideControl") = panelControlName) Then _
        fieldList.Add(attrGroup)
    Next
    Return CType(fieldList.ToArray(GetType(ComponentAttributeGroup)), ComponentAttributeGroup())
  End Function

  Function GetFieldValue(ByVal panelControlName As String, ByVal fieldName As String) As ComponentAttributeGroup
    ' Returns the first FieldValue in the panel, in key order, whose Field attribute equals
    ' fieldName, or Nothing when there is none.
    Dim fieldList As ComponentAttributeGroup() = GetFieldValues(panelControlName)
    For Each field As ComponentAttributeGroup In fieldList
      If field.IsAttributePresent("Field") AndAlso _
          field.GetAttribute("Field") = fieldName Then _
          Return field
    Next
    Return Nothing
  End Function

  Function GetQuickAddButton(ByVal panelControlName As String, ByVal fieldName As String) As ComponentAttributeGroup
    Dim fieldGroup As ComponentAttributeGroup = GetFieldValue(panelControlName, fieldName)

    ' Without a FieldValue for fieldName in the panel, no button search takes place.
    If fieldGroup Is Nothing Then Return Nothing

    For Each buttonGroup As ComponentAttributeGroup In subComponentAttributeGroups.Values
      ' A quick-add button is an ImageButton in the same panel whose ControlToUpdate property
      ' holds the field compositor's Name. These are exactly the buttons that GetPanelButtons and
      ' GetRowButtons leave out.
      If buttonGroup.GetAttribute("Type") = "ImageButton" AndAlso _
        buttonGroup.GetAttribute("InsideControl") = panelControlName AndAlso _
        buttonGroup.IsPropertyExists("ControlToUpdate") AndAlso _
        buttonGroup.GetPropertyString("ControlToUpdate") = fieldGroup.Name Then
        Return buttonGroup
      End If
    Next

    Return Nothing
  End Function

  ''' <summary>
  ''' Returns the attribute group for all datasources.
  ''' </summary>
  ''' <returns></returns>
  Function GetAllDataSources() As ComponentAttributeGroup()
    ' Collects DataSource compositors anywhere on the page, in key order.
    Dim dsList As New ArrayList()
    Dim attrGroup As ComponentAttributeGroup
    For Each attrGroup In subComponentAttributeGroups.Values
      If (attrGroup.GetAttribute("Type") = "DataSource") Then
        dsList.Add(attrGroup)
      End If
    Next
    Return CType(dsList.ToArray(GetType(ComponentAttributeGroup)), ComponentAttributeGroup())
  End Function

  Function GetImageField(ByVal panelControlName As String, ByVal fieldName As String) As ComponentAttributeGroup
    Dim fieldGroup As ComponentAttributeGroup = GetFieldValue(panelControlName, fieldName)

    If fieldGroup Is Nothing Then Return Nothing

    ' Once a FieldValue for fieldName exists in the panel, the result is the first FieldValue in
    ' that panel, in key order, whose FieldDisplayStyle is Image.
    For Each gr As ComponentAttributeGroup In subComponentAttributeGroups.Values
      If gr.GetAttribute("Type") = "FieldValue" AndAlso _
        gr.GetAttribute("InsideControl") = panelControlName AndAlso _
        gr.IsAttributePresent("FieldDisplayStyle") AndAlso _
        gr.GetAttribute("FieldDisplayStyle") = "Image" Then
        Return gr
      End If
    Next

    Return Nothing
  End Function

  ' The insanity with FileUpload and Image stems from the fact that the cdf is hardcoded
  ' to generate code depending on web layout designer calling the component attributes "Image" and "FileUpload".
  Function GetFileUploadField(ByVal panelControlName As String, ByVal fieldName As String) As ComponentAttributeGroup
    Dim fieldGroup As ComponentAttributeGroup = GetFieldValue(panelControlName, fieldName)

    If fieldGroup Is Nothing Then Return Nothing

    ' Same lookup as GetImageField, matching FieldDisplayStyle FileUpload instead.
    For Each gr As ComponentAttributeGroup In subComponentAttributeGroups.Values
      If gr.GetAttribute("Type") = "FieldValue" AndAlso _
        gr.GetAttribute("InsideControl") = panelControlName AndAlso _
        gr.IsAttributePresent("FieldDisplayStyle") AndAlso _
        gr.GetAttribute("FieldDisplayStyle") = "FileUpload" Then
        Return gr
      End If
    Next

    Return Nothing
  End Function

  ' The insanity with FileUpload and Image stems from the fact that the cdf is hardcoded
  ' to generate code depending on web layout designer calling the component attributes "Image" and "FileUpload".
  Function GetFileUploadFields() As ComponentAttributeGroup()
    Dim fieldList As New ArrayList()
    ' Looks across all panels for FieldValue compositors that carry a FilenameField property.
    For Each attrGroup As ComponentAttributeGroup In subComponentAttributeGroups.Values
      If attrGroup.GetAttribute("Type") = "FieldValue" AndAlso _
        attrGroup.IsPropertyExists("FilenameField") Then
        fieldList.Add(attrGroup)
      End If
    Next
    Return CType(fieldList.ToArray(GetType(ComponentAttributeGroup)), ComponentAttributeGroup())
  End Function

  ''' <summary>
  ''' Returns the attribute groups for panel inside Button for given table(controlname) or record (panel control name)
  ''' </summary>
  ''' <param name="panelControlName">Name of the Panel Control</param>
  ''' <returns>array of ComponentAttributeGroups</returns>
  Function GetPanelButtons(ByVal panelControlName As String) As ComponentAttributeGroup()
    Dim buttonList As New ArrayList()
    Dim attrGroup As ComponentAttributeGroup
    Dim insideItemTemplate As Boolean

    For Each attrGroup In subComponentAttributeGroups.Values
      ' Takes the ImageButtons in the panel that have no ControlToUpdate. Those outside the item
      ' template are returned here; the others are returned by GetRowButtons.
      If (attrGroup.GetAttribute("Type") = "ImageButton" AndAlso _
          attrGroup.GetAttribute("InsideControl") = panelControlName) AndAlso _
          Not attrGroup.IsPropertyExists("ControlToUpdate") Then
        ' Buttons inside row template have a different case.
        insideItemTemplate = False
        If attrGroup.IsAttributePresent("InsideItemTemplate") Then
          ' Boolean.Parse throws FormatException when InsideItemTemplate holds text other than
          ' True or False. A missing attribute means the button is not in the template.
          insideItemTemplate = Boolean.Parse(attrGroup.GetAttribute("InsideItemTemplate"))
        End If
        If Not insideItemTemplate Then
          buttonList.Add(attrGroup)
        End If
      End If
    Next
    Return CType(buttonList.ToArray(GetType(ComponentAttributeGroup)), ComponentAttributeGroup())
  End Function

  Function GetRowButtons(ByVal panelControlName As String) As ComponentAttributeGroup()
    Dim buttonList As New ArrayList()
    Dim attrGroup As ComponentAttributeGroup
    Dim insideItemTemplate As Boolean
    ' Mirrors GetPanelButtons, keeping only buttons whose InsideItemTemplate parses as True.
    For Each attrGroup In subComponentAttributeGroups.Values
      If (attrGroup.GetAttribute("Type") = "ImageButton" AndAlso _
          attrGroup.GetAttribute("InsideControl") = panelControlName) AndAlso _
          Not attrGroup.IsPropertyExists("ControlToUpdate") Then

        insideItemTemplate = False
        If attrGroup.IsAttributePresent("InsideItemTemplate") Then
          insideItemTemplate = Boolean.Parse(attrGroup.GetAttribute("InsideItemTemplate"))
        End If
        If insideItemTemplate Then
          buttonList.Add(attrGroup)
        End If
      End If
    Next
    Return CType(buttonList.ToArray(GetType(ComponentAttributeGroup)), ComponentAttributeGroup())
  End Function

  ''' <summary>
  ''' Returns the attribute group for a table inside which all the field label and literal
  ''' </summary>
  ''' <param name="panelControlName">Name of the Table Control</param>
  ''' <returns>array of all field label and literals insidecontrol (panelControlName)</returns>
  Function GetFieldLabels(ByVal panelControlName As String) As ComponentAttributeGroup()
    Dim fieldList As New ArrayList()
    Dim attrGroup As ComponentAttributeGroup

    ' An empty panel name returns an empty array. Otherwise FieldSort and Literal compositors in
    ' the panel are collected in key order.
    If panelControlName = "" Then Return CType(fieldList.ToArray(GetType(ComponentAttributeGroup)), ComponentAttributeGroup())
    For Each attrGroup In subComponentAttributeGroups.Values
      If ((attrGroup.GetAttribute("Type") = "FieldSort" OrElse _
          attrGroup.GetAttribute("Type") = "Literal") AndAlso _
          attrGroup.GetAttribute("InsideControl") = panelControlName) Then
        fieldList.Add(attrGroup)
      End If
    Next
    Return CType(fieldList.ToArray(GetType(ComponentAttributeGroup)), ComponentAttributeGroup())
  End Function

  ''' <summary>
  ''' Returns the attribute groups for panel inside Button for given table(controlname) or record (panel control name)
  ''' </summary>
  ''' <param name="panelControlName">Name of the Panel Control</param>
  ''' <returns>array of ComponentAttributeGroups</returns>
  Function GetSearchButtons(ByVal panelControlName As String) As ComponentAttributeGroup()
    Dim fieldList As New ArrayList()
    Dim attrGroup As ComponentAttributeGroup
    If panelControlName = "" Then Return CType(fieldList.ToArray(GetType(ComponentAttributeGroup)), ComponentAttributeGroup())
    For Each attrGroup In subComponentAttributeGroups.Values
      ' Collects Buttons in the panel whose Button-CommandName property is exactly Search.
      If (attrGroup.GetAttribute("Type") = "Button" AndAlso _
          attrGroup.GetAttribute("InsideControl") = panelControlName AndAlso _
          attrGroup.IsPropertyExists("Button-CommandName") AndAlso _
         attrGroup.GetPropertyString("Button-CommandName") = "Search") Then
        fieldList.Add(attrGroup)
      End If
    Next
    Return CType(fieldList.ToArray(GetType(ComponentAttributeGroup)), ComponentAttributeGroup())
  End Function

  Function GetFieldLabel(ByVal panelControlName As String, ByVal fieldName As String) As ComponentAttributeGroup
    ' Returns the first label or literal in the panel whose Field attribute equals fieldName, or
    ' Nothing.
    Dim fieldList As ComponentAttributeGroup() = GetFieldLabels(panelControlName)
    For Each field As ComponentAttributeGroup In fieldList
      If field.IsAttributePresent("Field") AndAlso _
          field.GetAttribute("Field") = fieldName Then _
          Return field
    Next
    Return Nothing
  End Function

  ''' <summary>
  ''' Returns all the filters for the given search panel.
  ''' </summary>
  ''' <param name="panelControlName">Name of the search panel.</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Function GetSearchFilters(ByVal panelControlName As String) As ComponentAttributeGroup()

    Dim fieldList As New ArrayList()
    Dim attrGroup As ComponentAttributeGroup

    If panelControlName = "" Then Return CType(fieldList.ToArray(GetType(ComponentAttributeGroup)), ComponentAttributeGroup())
    For Each attrGroup In subComponentAttributeGroups.Values
      ' Collects SearchFilter compositors whose InsideControl is the panel.
      If attrGroup.GetAttribute("Type") = "SearchFilter" AndAlso _
          attrGroup.GetAttribute("InsideControl") = panelControlName Then
        fieldList.Add(attrGroup)
      End If
    Next
    Return CType(fieldList.ToArray(GetType(ComponentAttributeGroup)), ComponentAttributeGroup())
  End Function

  ''' <summary>
  ''' Returns the filter component on a given field and operator.
  ''' </summary>
  ''' <param name="panelControlName"></param>
  ''' <param name="fieldName"></param>
  ''' <param name="filterOperator"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Function GetFilter(ByVal panelControlName As String, ByVal fieldName As String, ByVal filterOperator As String) As ComponentAttributeGroup

    Dim fieldList As New ArrayList()
    Dim attrGroup As ComponentAttributeGroup

    ' An empty panel name returns Nothing rather than an empty result.
    If panelControlName = "" Then Return Nothing
    For Each attrGroup In subComponentAttributeGroups.Values
      If (attrGroup.GetAttribute("Type") = "FieldFilter" OrElse _
              attrGroup.GetAttribute("Type") = "DateFilter") Then
        ' Every condition must hold: same panel, InternalUse:Table and Field properties present,
        ' the Field property equal to fieldName, a FieldDisplayStyle attribute, and a
        ' FilterOperator property equal to filterOperator. The first match in key order wins.
        If attrGroup.GetAttribute("InsideControl") = panelControlName AndAlso _
            attrGroup.IsPropertyExists("InternalUse:Table") AndAlso _
          attrGroup.IsPropertyExists("Field") AndAlso _
        attrGroup.GetPropertyString("Field") = fieldName AndAlso _
        attrGroup.IsAttributePresent("FieldDisplayStyle") AndAlso _
        attrGroup.IsPropertyExists("FilterOperator") AndAlso _
        attrGroup.GetPropertyString("FilterOperator") = filterOperator Then
          Return attrGroup
        End If
      End If
    Next
    Return Nothing
  End Function
  ''' <summary>
  ''' Returns all the Filters for the particel SearchPanel
  ''' </summary>
  ''' <param name="panelControlName">ControlName of the SearchPanel</param>
  ''' <returns>FilterArray</returns>
  ''' <remarks></remarks>
  Function GetFilters(ByVal panelControlName As String) As ComponentAttributeGroup()

    Dim fieldList As New ArrayList()
    Dim attrGroup As ComponentAttributeGroup

    If panelControlName = "" Then Return CType(fieldList.ToArray(GetType(ComponentAttributeGroup)), ComponentAttributeGroup())
    For Each attrGroup In subComponentAttributeGroups.Values
      If (attrGroup.GetAttribute("Type") = "FieldFilter" OrElse _
        attrGroup.GetAttribute("Type") = "DateFilter") Then
        ' Applies the same tests as GetFilter without comparing field and operator, and collects
        ' every match.
        If (attrGroup.GetAttribute("InsideControl") = panelControlName AndAlso _
            attrGroup.IsPropertyExists("InternalUse:Table") AndAlso _
          attrGroup.IsPropertyExists("Field") AndAlso _
        attrGroup.IsAttributePresent("FieldDisplayStyle")) Then
          fieldList.Add(attrGroup)
        End If
      End If
    Next
    Return CType(fieldList.ToArray(GetType(ComponentAttributeGroup)), ComponentAttributeGroup())
  End Function

  Function GetAllFilters() As ComponentAttributeGroup()

    Dim fieldList As New ArrayList()
    Dim attrGroup As ComponentAttributeGroup

    For Each attrGroup In subComponentAttributeGroups.Values
      If attrGroup.GetAttribute("Type") = "FieldFilter" OrElse _
          attrGroup.GetAttribute("Type") = "DateFilter" Then
        ' Looks across all panels and requires only the InternalUse:Table and Field properties, so
        ' filters without FieldDisplayStyle appear here but not in GetFilters.
        If attrGroup.IsPropertyExists("InternalUse:Table") AndAlso _
          attrGroup.IsPropertyExists("Field") Then
          fieldList.Add(attrGroup)
        End If
      End If
    Next

    Return CType(fieldList.ToArray(GetType(ComponentAttributeGroup)), ComponentAttributeGroup())
  End Function

  Function GetInsideControls(ByVal panelControlName As String) As ComponentAttributeGroup()
    If panelControlName Is Nothing Then
      panelControlName = ""
    End If

    Dim insideList As New ArrayList()
    Dim attrGroup As ComponentAttributeGroup
    For Each attrGroup In subComponentAttributeGroups.Values
      ' Nothing is treated as empty, and a compositor without InsideControl reads as empty, so an
      ' empty name returns the top-level controls.
      If attrGroup.GetAttribute("InsideControl", "") = panelControlName Then insideList.Add(attrGroup)
    Next

    Return CType(insideList.ToArray(GetType(ComponentAttributeGroup)), ComponentAttributeGroup())
  End Function

  Function GetInsideControls(ByVal panelControlName As String, ByVal insideItemTemplate As Boolean) As ComponentAttributeGroup()

    Dim fieldList As New ArrayList()
    Dim attrGroup As ComponentAttributeGroup
    If panelControlName = "" Then Return CType(fieldList.ToArray(GetType(ComponentAttributeGroup)), ComponentAttributeGroup())
    For Each attrGroup In subComponentAttributeGroups.Values
      ' Unlike the other overload, an empty name returns nothing here, and InsideControl must be
      ' present. Convert.ToString of a Boolean gives True or False, compared case-sensitively with
      ' InsideItemTemplate, which defaults to False; lower-case true matches neither.
      If attrGroup.IsAttributePresent("InsideControl") AndAlso _
          attrGroup.GetAttribute("InsideControl") = panelControlName AndAlso _
          attrGroup.GetAttribute("InsideItemTemplate", "False") = Convert.ToString(insideItemTemplate) Then
        fieldList.Add(attrGroup)
      End If
    Next
    Return CType(fieldList.ToArray(GetType(ComponentAttributeGroup)), ComponentAttributeGroup())
  End Function

  Function GetLayoutDefinition() As String
    ' Applies the same CDATA stripping as GetPageDefinition, to the layout definition.
    If (Not xmlComponentDefinition Is Nothing) AndAlso _
       (Not xmlComponentDefinition.LayoutDefinition Is Nothing) Then
      Dim tmp As String = xmlComponentDefinition.LayoutDefinition
      tmp = tmp.Replace("<![CDATA[", "")
      tmp = tmp.Replace("]]>", "")
      Return tmp
    Else
      Return Nothing
    End If
  End Function

  ''' <summary>
  ''' Returns the version of generated definitions (CDF, Layout definition, Page Definition, Control definitions for web)
  ''' </summary>
  ''' <returns>Generated version</returns>
  ''' <remarks></remarks>
  Function GetVersion() As Version
    Dim versionStr As String
    Dim retVersion As Version = Nothing
    Try
      If (Not xmlComponentDefinition Is Nothing) Then
        versionStr = xmlComponentDefinition.Version
        ' A two-part version gains a zero build, so 5.1 becomes 5.1.0; three- and four-part
        ' strings are kept as they are.
        If versionStr.Split(CType(".", Char)).Length = 2 Then versionStr &= ".0"
        retVersion = New Version(versionStr)
      End If
    Catch ex As Exception
      ' Any failure, including a Nothing version string or text such as abc, becomes
      ' ArgumentException. Nothing is returned only when no generated object exists.
      Throw New ArgumentException("Incorrect version for the current page")
    End Try
    Return retVersion
  End Function

  Function GetVersionInString() As String
    If (Not xmlComponentDefinition Is Nothing) Then
      ' The trimmed value is used only to detect blank text; non-blank text is returned untrimmed.
      If (xmlComponentDefinition.Version.Trim() = "") Then
        Return ""
      Else
        Return xmlComponentDefinition.Version
      End If
    Else
      Return ""
    End If
  End Function


  ''' <summary>
  ''' Sets the version in the XML.
  ''' </summary>
  ''' <param name="version"></param>
  ''' <remarks></remarks>
  Sub SetVersion(ByVal version As Version)
    ' Only Major, Minor and Build are written, so Revision is dropped. A Version built from two
    ' parts has Build -1 and would be written as Major.Minor.-1.
    xmlComponentDefinition.Version = version.Major.ToString() + "." + version.Minor.ToString() + "." + version.Build.ToString()
  End Sub

  ''' <summary>
  ''' Searches inside the SubCompoentDefinition to find the first RecordPanel(Record)
  ''' </summary>
  ''' <returns>The ComponentAttributeGroup of the Record Panel</returns>
  Public Function GetFirstRecordPanel() As ComponentAttributeGroup
    Dim se As IDictionaryEnumerator
    Dim de As DictionaryEntry
    Dim subCompDefinition As ComponentAttributeGroup

    ' Returns the first Record compositor in key order, or Nothing.
    se = subComponentAttributeGroups.GetEnumerator
    While se.MoveNext
      de = se.Current
      subCompDefinition = CType(de.Value, ComponentAttributeGroup)
      If subCompDefinition.IsAttributePresent("Type") then
        If subCompDefinition.GetAttribute("Type", Nothing) = "Record" Then
          Return subCompDefinition
        End If
      End if
    End While

    Return Nothing  'did not find any Record Panel'

  End Function

  ''' <summary>
  ''' Searches inside the SubCompoentDefinition to find the first TablePanel(Table)
  ''' </summary>
  ''' <returns>The ComponentAttributeGroup of the Table Panel</returns>

  Public Function GetFirstTablePanel() As ComponentAttributeGroup
    Dim se As IDictionaryEnumerator
    Dim de As DictionaryEntry
    Dim subCompDefinition As ComponentAttributeGroup

    ' Returns the first Table compositor in key order, or Nothing.
    se = subComponentAttributeGroups.GetEnumerator
    While se.MoveNext
      de = se.Current
      subCompDefinition = CType(de.Value, ComponentAttributeGroup)
      If subCompDefinition.IsAttributePresent("Type") then
        If subCompDefinition.GetAttribute("Type", Nothing) = "Table" Then
          Return subCompDefinition
        End If
      End if
    End While

    Return Nothing  'did not find any Table Panel'
  End Function

  ''' <summary>
  ''' Sets the page definition in the generated sub definition.
  ''' </summary>
  ''' <param name="pageDef">The page definition to set.</param>
  ''' <param name="makeCdataFlg">Needs to be set if no CDATA tags need to be added.</param>
  ''' <remarks></remarks>
  Sub SetPageDefinition(ByVal pageDef As String, ByVal makeCdataFlg As Boolean)
    If Not (xmlComponentDefinition Is Nothing) Then
      ' A True flag wraps the text in CDATA markers; False stores it unchanged, as
      ' GetCompDefinition does. Nothing happens when there is no generated object.
      If makeCdataFlg Then
        pageDef = "<![CDATA[" + pageDef + "]]>"
      End If
      xmlComponentDefinition.PageDefinition = pageDef
    End If
  End Sub

  ''' <summary>
  ''' Sets the layout definition in the generated sub definition.
  ''' </summary>
  ''' <param name="layoutDef">The layout definition to set.</param>
  ''' <param name="makeCdataFlg">Needs to be set if no CDATA tags need to be added.</param>
  ''' <remarks></remarks>
  Sub SetLayoutDefinition(ByVal layoutDef As String, ByVal makeCdataFlg As Boolean)
    If (Not xmlComponentDefinition Is Nothing) Then
      ' Same rule as SetPageDefinition, applied to the layout definition.
      If makeCdataFlg Then
        layoutDef = "<![CDATA[" + layoutDef + "]]>"
      End If
      xmlComponentDefinition.LayoutDefinition = layoutDef
    End If
  End Sub

  ''' <summary>
  ''' Gets the enumerations for the fieldvariable
  ''' </summary>
  ''' <param name="fvCompositorName">Name of the fieldvariable compositor</param>
  ''' <returns>An array list containing the items</returns>
  ''' <remarks></remarks>
  Function GetFVEnumerations(ByVal fvCompositorName As String) As ArrayList
    ' The compositor must exist. SpecifiedItems is found by scanning the attribute dictionary with
    ' an exact, case-sensitive key. The stored ArrayList itself is returned, or Nothing when the
    ' key is absent.
    If Not subComponentAttributeGroups.Contains(fvCompositorName) Then
      Throw New ArgumentException("FieldValue Compositor " + fvCompositorName + " not found")
    End If

    Dim attrGrp As ComponentAttributeGroup = subComponentAttributeGroups.Item(fvCompositorName)
    Dim selfAttributes As IDictionary = attrGrp.GetAttributes()
    Dim key As String
    Dim de As DictionaryEntry
    Dim fvEnumerations As ArrayList = Nothing
    Dim e As IDictionaryEnumerator = selfAttributes.GetEnumerator
    While e.MoveNext()
      de = e.Current
      key = CStr(de.Key)
      If (key.Equals("SpecifiedItems")) Then
        fvEnumerations = CType(de.Value, ArrayList)
        Exit While
      End If
    End While
    Return fvEnumerations
  End Function

  Function GetCompositorAttribute(ByVal compositorName As String, ByVal attributeName As String) As String
    ' Throws ArgumentException for an unknown compositor; otherwise returns what the group's
    ' GetAttribute yields.
    If Not subComponentAttributeGroups.Contains(compositorName) Then
      Throw New ArgumentException("Compositor " + compositorName + " not found")
    End If

    Dim attrGrpOfCompositor = CType(subComponentAttributeGroups.Item(compositorName), ComponentAttributeGroup)

    Dim attrValue As String = attrGrpOfCompositor.GetAttribute(attributeName)

    Return attrValue
  End Function

  Function GetCompositorPassthroughAttribute(ByVal compositorName As String, ByVal attributeName As String) As String
    If Not subComponentAttributeGroups.Contains(compositorName) Then
      Throw New ArgumentException("Compositor " + compositorName + " not found")
    End If

    Dim attrGrpOfCompositor = CType(subComponentAttributeGroups.Item(compositorName), ComponentAttributeGroup)

    ' Returns the Value of the named passthrough property of the compositor.
    Dim attrValue As String = attrGrpOfCompositor.GetProperty(attributeName).Value

    Return attrValue
  End Function

  Function GetCdfPath() As String
    ' Without a stored path, the path is derived from the generated Self's Layout: the application
    ' path's text from its last dot onward becomes .xml, so Orders.html becomes Orders.xml. A path
    ' with no dot makes LastIndexOf return -1, and Substring then throws
    ' ArgumentOutOfRangeException.
    If IsNothing(myCdfPath) Then
      Dim appPath As String = SharedUtils.GetApplicationPath(xmlComponentDefinition.Self.Layout, "")
      Return appPath.Substring(0, appPath.LastIndexOf(".")) & ".xml"
    Else
      Return myCdfPath
    End If
  End Function

  Function GetLayoutPath() As String
    Dim layoutPath As String = GetCdfPath()
    If layoutPath Is Nothing Then layoutPath = SharedUtils.GetApplicationPath(xmlComponentDefinition.Self.Layout, "")
    Dim layoutPathBase As String = layoutPath.Substring(0, layoutPath.LastIndexOf("."))
    ' The layout file sits next to the CDF with the same base name. .html is preferred over .htm:
    ' Orders.xml leads to Orders.html if it exists, otherwise Orders.htm, otherwise Nothing.
    If IO.File.Exists(layoutPathBase & ".html") Then
      Return layoutPathBase & ".html"
    ElseIf IO.File.Exists(layoutPathBase & ".htm") Then
      Return layoutPathBase & ".htm"
    Else
      Return Nothing
    End If
  End Function

  Function GetLayoutPathWithoutExt() As String
    Dim layoutPath As String = GetCdfPath()
    If layoutPath Is Nothing Then layoutPath = SharedUtils.GetApplicationPath(xmlComponentDefinition.Self.Layout, "")
    ' Same lookup as GetLayoutPath, but returns the base path without extension, or Nothing when
    ' neither file exists.
    Dim layoutPathBase As String = layoutPath.Substring(0, layoutPath.LastIndexOf("."))
    If IO.File.Exists(layoutPathBase & ".html") Then
      Return layoutPathBase
    ElseIf IO.File.Exists(layoutPathBase & ".htm") Then
      Return layoutPathBase
    Else
      Return Nothing
    End If

  End Function

  ''' <summary>
  ''' Returns the attribute groups (compositors)
  ''' for each web control on the page.
  ''' </summary>
  ''' <returns>An ordered dictionary (key:value)=>(compositorName, ComponentAttributeGroup)</returns>
  ''' <remarks>Self and Page attribute groups are not returned. use GetSelfAttributes and GetPageAttribute</remarks>
  Function GetAttributeGroups() As IDictionary
    ' Returns the live dictionary, so callers can change compositors without going through the
    ' checks in AddCompositor.
    Return subComponentAttributeGroups
  End Function

  Function GetEventBindingsForSelf() As IList
    ' Returns the self group's live list.
    Return selfAttributeGroup.eventBindings
  End Function


  Function GetSelfAttribute(ByVal attributeName As String, Optional ByVal defaultVal As String = Nothing) As String
    Return selfAttributeGroup.GetAttribute(attributeName, defaultVal)
  End Function

  Function GetDeviceSize(ByVal cdf As ComponentDefinition) As String
    ' Reads the given definition's generated Self, so the value comes from its last load or
    ' RenewSelfXml, not from pending edits to its self group.
    Return cdf.xmlComponentDefinition.Self.DeviceSize
  End Function

  Function GetMasterLayout(ByVal cdf As ComponentDefinition) As String
    ' Same source as GetDeviceSize: the generated Self, not the self attribute group.
    Return cdf.xmlComponentDefinition.Self.MasterLayout
  End Function

  Function RemoveCompositor(ByVal compositorName As String, Optional ByVal ignoreException As Boolean = False) As Boolean
    ' An empty name is treated as a missing compositor.
    If compositorName = "" OrElse Not IsCompositorExisting(compositorName) Then
      If ignoreException Then
        Return False
      Else
        Throw New ArgumentException("Compositor " + compositorName + " does not exist")
      End If
    End If
      subComponentAttributeGroups.Remove(compositorName)
      Return True
  End Function

  Function RemoveCompositorAttribute(ByVal compositorName As String, ByVal attributeName As String) As Boolean
    If Not subComponentAttributeGroups.Contains(compositorName) Then
      Throw New ArgumentException("Compositor " + compositorName + " not found")
    End If

    Dim attrGrpOfCompositor As ComponentAttributeGroup = CType(subComponentAttributeGroups.Item(compositorName), ComponentAttributeGroup)
    attrGrpOfCompositor.RemoveAttribute(attributeName)
    Return True
  End Function

  Function RemoveSelfAttribute(ByVal attributeName As String) As Boolean
    Return selfAttributeGroup.RemoveAttribute(attributeName)
  End Function

  Function RemoveCompositorPassthroughAttribute(ByVal compositorName As String, ByVal passthroughAttributeName As String, Optional ByVal ignoreCase As Boolean = False) As Boolean
    If Not subComponentAttributeGroups.Contains(compositorName) Then
      Throw New ArgumentException("Compositor " + compositorName + " not found")
    End If
    Dim attrGrpOfCompositor As ComponentAttributeGroup = CType(subComponentAttributeGroups.Item(compositorName), ComponentAttributeGroup)
    ' ignoreCase is passed on to the group's property removal. The method returns True whenever
    ' the compositor exists.
    attrGrpOfCompositor.RemoveProperty(passthroughAttributeName, ignoreCase)
    Return True
  End Function


  Sub RemoveCompositorPassthroughAttributes(ByVal compositorName As String)
    If Not subComponentAttributeGroups.Contains(compositorName) Then
      Throw New ArgumentException("Compositor " + compositorName + " not found")
    End If
    Dim attrGrpOfCompositor As ComponentAttributeGroup = CType(subComponentAttributeGroups.Item(compositorName), ComponentAttributeGroup)
    ' Clears every passthrough property of the compositor; plain attributes stay.
    attrGrpOfCompositor.ClearProperties()
  End Sub

  Function RenameCompositor(ByVal oldCompositorName As String, ByVal newCompositorName As String) As Boolean
    If Not subComponentAttributeGroups.Contains(oldCompositorName) Then
      Throw New ArgumentException("Compositor " + oldCompositorName + " is not found in Self")
    End If
    ' A rename is a Name update, and UpdateCompositorAttribute moves the group to the new key.
    Return Me.UpdateCompositorAttribute(oldCompositorName, "Name", newCompositorName)
  End Function

  'XMLComponent hold compositor attributes for a fieldlist, hierarchy or choice 
  Sub AddCompositor(ByVal compositorName As String, ByVal attrGroup As ComponentAttributeGroup)
    Dim compositorType As String = attrGroup.GetAttribute("Type")
    ' Page groups are refused, and so are duplicate names, both with ArgumentException.
    If (compositorType = "Page") Then
      Throw New ArgumentException("Can not add Page type as a compositor")
    End If
    If (subComponentAttributeGroups.Contains(compositorName)) Then
      Throw New ArgumentException("Compositor " + compositorName + " has already been added to Self")
    End If

    subComponentAttributeGroups.Add(compositorName, attrGroup)
    ' The parent is set only after a successful add, so a rejected group keeps its old parent.
    attrGroup.setParent(Me)
  End Sub

  Sub AddOrUpdateCompositor(ByVal compositorName As String, ByVal attrGroup As ComponentAttributeGroup)
    ' Compositor names are unique.
    If (subComponentAttributeGroups.Contains(compositorName)) Then
      ' The old group is removed before the add. If AddCompositor then throws, for example for a
      ' Page group, the old group is already gone.
      RemoveCompositor(compositorName)
    End If
    AddCompositor(compositorName, attrGroup)
  End Sub

  Sub CreateOrUpdateSelfAttribute(ByVal attributeName As String, ByVal attributeValue As String)
    selfAttributeGroup.CreateOrUpdateAttribute(attributeName, attributeValue)
  End Sub


  Function UpdateSelfAttribute(ByVal attributeName As String, ByVal attributeValue As String) As Boolean
    Dim result As Boolean = selfAttributeGroup.UpdateAttribute(attributeName, attributeValue)
    Return result
  End Function

  Function CreateOrUpdateCompositorAttribute(ByVal compositorName As String, _
                           ByVal attributeName As String, _
                              ByVal attributeValue As String) As Boolean

    If Not subComponentAttributeGroups.Contains(compositorName) Then
      Throw New ArgumentException("Compositor " + compositorName + " not found")
    End If

    Dim attrGrpOfCompositor As ComponentAttributeGroup = CType(subComponentAttributeGroups.Item(compositorName), ComponentAttributeGroup)

    ' Passes on the result of the group's own CreateOrUpdateAttribute.
    Return attrGrpOfCompositor.CreateOrUpdateAttribute(attributeName, attributeValue)
  End Function

  Function CreateOrUpdateCompositorPassthroughAttribute(ByVal compositorName As String, ByVal attributeName As String, ByVal attributeValue As String, Optional ByVal ignoreCase As Boolean = False) As Boolean

    If Not subComponentAttributeGroups.Contains(compositorName) Then
      Throw New ArgumentException("Compositor " + compositorName + " not found")
    End If

    Dim attrGrpOfCompositor As ComponentAttributeGroup = CType(subComponentAttributeGroups.Item(compositorName), ComponentAttributeGroup)

    ' ignoreCase is passed on to the group's property update. The three passthrough overloads
    ' differ only in the fourth argument: an ignore-case flag, a type given as text, or a
    ' PassThroughValueType.
    attrGrpOfCompositor.AddOrModifyProperty(attributeName, attributeValue, ignoreCase)

    Return True
  End Function

  Function CreateOrUpdateCompositorPassthroughAttribute(ByVal compositorName As String, ByVal attributeName As String, ByVal attributeValue As String, ByVal attributeType As String) As Boolean

    If Not subComponentAttributeGroups.Contains(compositorName) Then
      Throw New ArgumentException("Compositor " + compositorName + " not found")
    End If

    Dim attrGrpOfCompositor As ComponentAttributeGroup = CType(subComponentAttributeGroups.Item(compositorName), ComponentAttributeGroup)

    attrGrpOfCompositor.AddOrModifyProperty(attributeName, attributeValue, attributeType)
    Return True
  End Function

  Function CreateOrUpdateCompositorPassthroughAttribute(ByVal compositorName As String, ByVal attributeName As String, ByVal attributeValue As String, ByVal attributeType As PassThroughValueType) As Boolean

    If Not subComponentAttributeGroups.Contains(compositorName) Then
      Throw New ArgumentException("Compositor " + compositorName + " not found")
    End If

    Dim attrGrpOfCompositor As ComponentAttributeGroup = CType(subComponentAttributeGroups.Item(compositorName), ComponentAttributeGroup)

    attrGrpOfCompositor.AddOrModifyProperty(attributeName, attributeValue, attributeType)
    Return True
  End Function

  ''' <summary>
  ''' Sets the enumerations for the field variable
  ''' </summary>
  ''' <param name="fvCompositorName">Name of the fieldvariable compositor</param>
  ''' <param name="enumerations">arraylist of enumerations</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Function CreateOrUpdateFVEnumerations(ByVal fvCompositorName As String, ByVal enumerations As ArrayList) As Boolean
    If Not subComponentAttributeGroups.Contains(fvCompositorName) Then
      Throw New ArgumentException("Compositor " + fvCompositorName + " not found")
    End If
    ' Works on the dictionary returned by GetAttributes: an existing SpecifiedItems entry is
    ' replaced, otherwise a new one is added, and the list is stored by reference.
    Dim attrGrp As ComponentAttributeGroup = subComponentAttributeGroups.Item(fvCompositorName)
    Dim selfAttributes As IDictionary = attrGrp.GetAttributes()
    If (selfAttributes.Contains("SpecifiedItems")) Then
      selfAttributes.Item("SpecifiedItems") = enumerations
    Else
      selfAttributes.Add("SpecifiedItems", enumerations)
    End If
    Return True
  End Function

  Function UpdateCompositorAttribute(ByVal compositorName As String, _
                              ByVal attributeName As String, _
                              ByVal attributeValue As String) As Boolean
    If Not subComponentAttributeGroups.Contains(compositorName) Then
      Throw New ArgumentException("Compositor " + compositorName + " not found")
    End If
    ' Renaming onto a name that another compositor holds is refused before anything changes.
    ' Setting Name to the compositor's current name is allowed.
    If attributeName = "Name" AndAlso attributeValue <> compositorName AndAlso subComponentAttributeGroups.Contains(attributeValue) Then
      Throw New ArgumentException("Compositor " + attributeValue + " already exists")
    End If

    Dim attrGrpOfCompositor As ComponentAttributeGroup = CType(subComponentAttributeGroups.Item(compositorName), ComponentAttributeGroup)

    Dim result As Boolean = attrGrpOfCompositor.UpdateAttribute(attributeName, attributeValue)
    ' The search tables on the search components get accepted only if the Compositors subComponentAttributeGroups are the same
    ' because the "name" attribute is the key.

    If (subComponentAttributeGroups.Contains(compositorName)) Then
      ' After any update the group is removed and re-added under its current Name attribute, so a
      ' Name change also changes its key. Renaming Btn1 to Btn2 leaves the group under Btn2 only.
      subComponentAttributeGroups.Remove(compositorName)
    End If
    subComponentAttributeGroups.Add(attrGrpOfCompositor.GetAttribute("Name"), attrGrpOfCompositor)

    Return result
  End Function

  Function setQueryDefinitionInCompositor(ByVal compositorName As String, _
                                          ByVal queryDefinition As ComponentDefinitionTypes.QueryDefinition) As Boolean
    If Not subComponentAttributeGroups.Contains(compositorName) Then
      Throw New ArgumentException("Compositor " + compositorName + " not found")
    End If
    Dim attrGrpOfCompositor As ComponentAttributeGroup = CType(subComponentAttributeGroups.Item(compositorName), ComponentAttributeGroup)

    ' The query definition object is stored as given; SortCompByFormula later reads its where
    ' clauses.
    attrGrpOfCompositor.QueryDefinition = queryDefinition
    Return True
  End Function

  Function setEventBindingsInSelf(ByVal eventBindings As IList) As Boolean
    ' An ArrayList is stored by reference, so later changes by the caller show up here; any other
    ' IList is copied into the existing list. Nothing is not an ArrayList, so it reaches AddRange,
    ' which throws ArgumentNullException.
    If TypeOf eventBindings Is ArrayList Then
      selfAttributeGroup.eventBindings = CType(eventBindings, ArrayList)
    Else
      selfAttributeGroup.eventBindings.Clear()
      selfAttributeGroup.eventBindings.AddRange(eventBindings)
    End If

    Return True
  End Function


  Function setEventBindingsInCompositor(ByVal compositorName As String, ByVal eventBindings As IList) As Boolean
    If Not subComponentAttributeGroups.Contains(compositorName) Then
      Throw New ArgumentException("Compositor " + compositorName + " not found")
    End If
    Dim attrGrpOfCompositor As ComponentAttributeGroup = CType(subComponentAttributeGroups.Item(compositorName), ComponentAttributeGroup)

    ' Same rule as setEventBindingsInSelf, applied to the named compositor after checking that it
    ' exists.
    If TypeOf eventBindings Is ArrayList Then
      attrGrpOfCompositor.eventBindings = CType(eventBindings, ArrayList)
    Else
      attrGrpOfCompositor.eventBindings.Clear()
      attrGrpOfCompositor.eventBindings.AddRange(eventBindings)
    End If

    Return True
  End Function

End Class
End Namespace
