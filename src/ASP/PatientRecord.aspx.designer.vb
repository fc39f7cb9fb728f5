Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class pr_patientrecord_aspx
        Inherits Global.PR_PatientRecord

        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/PR/PatientRecord.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                Dim dependencies(1) As String
                dependencies(0) = "~/PR/PatientRecord.aspx"
                dependencies(1) = "~/PR/PatientRecord.aspx.vb"
                __fileDependencies = GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlScriptManager1() As System.Web.UI.ScriptManager
            Dim ctrl As New System.Web.UI.ScriptManager()
            ScriptManager1 = ctrl
            ctrl.ID = "ScriptManager1"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As System.Web.UI.WebControls.ListItem
            Dim item As New System.Web.UI.WebControls.ListItem()
            item.Value = "C"
            item.Text = "Category Wise"
            Return item
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As System.Web.UI.WebControls.ListItem
            Dim item As New System.Web.UI.WebControls.ListItem()
            item.Value = "E"
            item.Text = "Episode Wise"
            Return item
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As System.Web.UI.WebControls.ListItem
            Dim item As New System.Web.UI.WebControls.ListItem()
            item.Value = "O"
            item.Text = "Chronological Order"
            Return item
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control2(ByVal __ctrl As System.Web.UI.WebControls.ListItemCollection)
            Dim categoryItem As System.Web.UI.WebControls.ListItem = __BuildControl__control3()
            __ctrl.Add(categoryItem)
            Dim episodeItem As System.Web.UI.WebControls.ListItem = __BuildControl__control4()
            __ctrl.Add(episodeItem)
            Dim chronologicalItem As System.Web.UI.WebControls.ListItem = __BuildControl__control5()
            __ctrl.Add(chronologicalItem)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldrpMenuOrder() As System.Web.UI.WebControls.DropDownList
            Dim ctrl As New System.Web.UI.WebControls.DropDownList()
            drpMenuOrder = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "drpMenuOrder"
            ctrl.AutoPostBack = True
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "width:72%")
            __BuildControl__control2(ctrl.Items)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlmenuContainer() As System.Web.UI.HtmlControls.HtmlGenericControl
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("section")
            menuContainer = ctrl
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "menuContainer")
            ctrl.ID = "menuContainer"
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "height:73%;")
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblVisitDate() As System.Web.UI.HtmlControls.HtmlGenericControl
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("label")
            lblVisitDate = ctrl
            ctrl.ID = "lblVisitDate"
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "            "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlDivRightCloseButton() As System.Web.UI.HtmlControls.HtmlGenericControl
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
            DivRightCloseButton = ctrl
            ctrl.ID = "DivRightCloseButton"
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "right:0px;width: 15px; height: 22px; border-bottom-color: White; border-bottom-width: 1px; background-color: rgb(211, 71, 27);")
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                <img src=""../Img/whiteclose.png"" id=""btnDialogClose"" style=""margin-left: -3px;"" title=""Close"" />" & vbCrLf & "            "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldivRightPanel() As System.Web.UI.HtmlControls.HtmlGenericControl
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
            divRightPanel = ctrl
            ctrl.ID = "divRightPanel"
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 329, True))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control6(ByVal __ctrl As System.Web.UI.Control)
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                    <div class=""divLoadStatus"" style=""top: 40px"">" & vbCrLf & "                        Working...Please Wait..." & vbCrLf & "                    </div>" & vbCrLf & "                "))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlupdateProgress1() As System.Web.UI.UpdateProgress
            Dim ctrl As New System.Web.UI.UpdateProgress()
            updateProgress1 = ctrl
            ctrl.ProgressTemplate = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control6))
            ctrl.ID = "updateProgress1"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlimgPhoto() As System.Web.UI.HtmlControls.HtmlImage
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlImage()
            imgPhoto = ctrl
            ctrl.TemplateControl = Me
            ctrl.Src = "../Img/nophoto.png"
            ctrl.ID = "imgPhoto"
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "LGShadow LGBorder")
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "padding: 4px; border-color: rgb(168, 168, 168); width: 43%;")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlimgVIP() As System.Web.UI.HtmlControls.HtmlImage
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlImage()
            imgVIP = ctrl
            ctrl.TemplateControl = Me
            ctrl.Src = "../Img/vip.png"
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("title", "VIP Patient")
            ctrl.Visible = False
            ctrl.ID = "imgVIP"
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "padding-top: 5px;")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlimgVVIP() As System.Web.UI.HtmlControls.HtmlImage
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlImage()
            imgVVIP = ctrl
            ctrl.TemplateControl = Me
            ctrl.Src = "../Img/vvip.png"
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("title", "VVIP Patient")
            ctrl.Visible = False
            ctrl.ID = "imgVVIP"
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "padding-top: 5px;")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblPatientId() As System.Web.UI.HtmlControls.HtmlGenericControl
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
            lblPatientId = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "BlueRTCurveBox")
            ctrl.ID = "lblPatientId"
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                        "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblPatientName() As System.Web.UI.HtmlControls.HtmlGenericControl
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
            lblPatientName = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "RedRBCurveBox")
            ctrl.ID = "lblPatientName"
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "padding-top: 3px; padding-bottom: 3px;line-height:15px;")
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                        "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblPatientAge() As System.Web.UI.HtmlControls.HtmlGenericControl
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
            lblPatientAge = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "PSub")
            ctrl.ID = "lblPatientAge"
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "text-align: right; font-weight: bold; font-size: 14px; color: black; line-height: 21px; border-bottom: 1px solid gray; margin-bottom: 5px;")
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                        "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblPatientDob() As System.Web.UI.HtmlControls.HtmlGenericControl
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
            lblPatientDob = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "PSub")
            ctrl.ID = "lblPatientDob"
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                        "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblPatientContact() As System.Web.UI.HtmlControls.HtmlGenericControl
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
            lblPatientContact = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "PSub")
            ctrl.ID = "lblPatientContact"
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                        "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblpatientInsurance() As System.Web.UI.HtmlControls.HtmlGenericControl
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
            lblpatientInsurance = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "PSub")
            ctrl.ID = "lblpatientInsurance"
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                        "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblPatientAddress() As System.Web.UI.HtmlControls.HtmlGenericControl
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
            lblPatientAddress = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "PSub")
            ctrl.ID = "lblPatientAddress"
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                        "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblPatientOccupation() As System.Web.UI.HtmlControls.HtmlGenericControl
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
            lblPatientOccupation = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "PSub")
            ctrl.ID = "lblPatientOccupation"
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "background-color: rgba(57, 153, 19, 0.16); color: rgb(27, 25, 27); font-weight: bold; padding: 5px;")
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                        "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltxtRemarks() As System.Web.UI.HtmlControls.HtmlTextArea
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlTextArea()
            txtRemarks = ctrl
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("placeholder", "Enter Remarks")
            ctrl.ID = "txtRemarks"
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("maxlength", "2000")
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("readonly", "readonly")
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "max-height: 300px;")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnSaveRemarks() As System.Web.UI.HtmlControls.HtmlInputButton
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlInputButton()
            btnSaveRemarks = ctrl
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("type", "button")
            ctrl.ID = "btnSaveRemarks"
            ctrl.Value = "Save"
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "NewButton")
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "display: none;")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlDivRemarks() As System.Web.UI.HtmlControls.HtmlGenericControl
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
            DivRemarks = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "DivRemarks"
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "width: 100%;")
            Dim remarksBox As System.Web.UI.HtmlControls.HtmlTextArea
            Dim saveButton As System.Web.UI.HtmlControls.HtmlInputButton
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                            <img src=""../img/DocComments.png"" style=""position: fixed; margin-top: 15px; margin-left: 3px;"" />" & vbCrLf & "                            "))
            remarksBox = __BuildControltxtRemarks()
            parser.AddParsedSubObject(remarksBox)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                            "))
            saveButton = __BuildControlbtnSaveRemarks()
            parser.AddParsedSubObject(saveButton)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                        "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnRefreshAllergy() As System.Web.UI.HtmlControls.HtmlInputButton
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlInputButton()
            btnRefreshAllergy = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("type", "button")
            ctrl.ID = "btnRefreshAllergy"
            ctrl.Value = "refresh"
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "display: none")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnRefreshPatientInfo() As System.Web.UI.HtmlControls.HtmlInputButton
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlInputButton()
            btnRefreshPatientInfo = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("type", "button")
            ctrl.ID = "btnRefreshPatientInfo"
            ctrl.Value = "refresh"
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "display: none")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhdnSession() As System.Web.UI.HtmlControls.HtmlInputButton
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlInputButton()
            hdnSession = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("type", "button")
            ctrl.ID = "hdnSession"
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "display: none;")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhdnHidePrint() As System.Web.UI.HtmlControls.HtmlInputHidden
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlInputHidden()
            hdnHidePrint = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdnHidePrint"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlBtnBack() As System.Web.UI.HtmlControls.HtmlInputButton
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlInputButton()
            BtnBack = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("type", "button")
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "NewButton")
            ctrl.ID = "BtnBack"
            ctrl.Value = "Back"
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "padding: 6px;margin-top:7px;margin-bottom:7px;")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlDivAlergy() As System.Web.UI.HtmlControls.HtmlGenericControl
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
            DivAlergy = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "DivAlergy"
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "Alergy LGShadow LGBorder")
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "max-height: 227px;")
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                        "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control7(ByVal __ctrl As System.Web.UI.Control)
            Dim photo As System.Web.UI.HtmlControls.HtmlImage
            Dim addressLabel, occupationLabel, remarksDiv As System.Web.UI.HtmlControls.HtmlGenericControl
            Dim refreshAllergyButton, refreshPatientInfoButton, sessionButton As System.Web.UI.HtmlControls.HtmlInputButton
            Dim hidePrintField As System.Web.UI.HtmlControls.HtmlInputHidden
            Dim backButton As System.Web.UI.HtmlControls.HtmlInputButton
            Dim allergyDiv As System.Web.UI.HtmlControls.HtmlGenericControl
            Dim vipImage, vvipImage As System.Web.UI.HtmlControls.HtmlImage
            Dim idLabel, nameLabel, ageLabel, dobLabel, contactLabel, insuranceLabel As System.Web.UI.HtmlControls.HtmlGenericControl
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                        "))
            photo = __BuildControlimgPhoto()
            parser.AddParsedSubObject(photo)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                        <div id=""PatientInfoTools"">" & vbCrLf & "                           " & vbCrLf & "                            <div id=""divlegend"">" & vbCrLf & "                            "))
            vipImage = __BuildControlimgVIP()
            parser.AddParsedSubObject(vipImage)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                            "))
            vvipImage = __BuildControlimgVVIP()
            parser.AddParsedSubObject(vvipImage)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                        </div>" & vbCrLf & "                        </div>" & vbCrLf & "                        <!--Patient #<br>-->" & vbCrLf & "                        " & vbCrLf & "                        "))
            idLabel = __BuildControllblPatientId()
            parser.AddParsedSubObject(idLabel)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                        <!-- Name <br>-->" & vbCrLf & "                        "))
            nameLabel = __BuildControllblPatientName()
            parser.AddParsedSubObject(nameLabel)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                        <!--Gender/ Age <br>-->" & vbCrLf & "                        "))
            ageLabel = __BuildControllblPatientAge()
            parser.AddParsedSubObject(ageLabel)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                        <!--DOB<br>-->" & vbCrLf & "                        "))
            dobLabel = __BuildControllblPatientDob()
            parser.AddParsedSubObject(dobLabel)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                        "))
            contactLabel = __BuildControllblPatientContact()
            parser.AddParsedSubObject(contactLabel)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                        "))
            insuranceLabel = __BuildControllblpatientInsurance()
            parser.AddParsedSubObject(insuranceLabel)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                        <div class=""PSub"" id=""lblpatientInsuranceInfo"">" & vbCrLf & "                        </div>" & vbCrLf & "                        "))
            addressLabel = __BuildControllblPatientAddress()
            parser.AddParsedSubObject(addressLabel)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                        "))
            occupationLabel = __BuildControllblPatientOccupation()
            parser.AddParsedSubObject(occupationLabel)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                        "))
            remarksDiv = __BuildControlDivRemarks()
            parser.AddParsedSubObject(remarksDiv)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                        "))
            refreshAllergyButton = __BuildControlbtnRefreshAllergy()
            parser.AddParsedSubObject(refreshAllergyButton)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                        "))
            refreshPatientInfoButton = __BuildControlbtnRefreshPatientInfo()
            parser.AddParsedSubObject(refreshPatientInfoButton)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                        "))
            sessionButton = __BuildControlhdnSession()
            parser.AddParsedSubObject(sessionButton)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                        "))
            hidePrintField = __BuildControlhdnHidePrint()
            parser.AddParsedSubObject(hidePrintField)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                        <div>" & vbCrLf & "                            "))
            backButton = __BuildControlBtnBack()
            parser.AddParsedSubObject(backButton)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                        </div>" & vbCrLf & "                        "))
            allergyDiv = __BuildControlDivAlergy()
            parser.AddParsedSubObject(allergyDiv)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                    "))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlUpdPanelAllergy() As System.Web.UI.UpdatePanel
            Dim ctrl As New System.Web.UI.UpdatePanel()
            UpdPanelAllergy = ctrl
            ctrl.ContentTemplate = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control7))
            ctrl.ID = "UpdPanelAllergy"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblid() As System.Web.UI.HtmlControls.HtmlGenericControl
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("label")
            lblid = ctrl
            ctrl.ID = "lblid"
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "BlueRoundBox")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblname() As System.Web.UI.HtmlControls.HtmlGenericControl
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("label")
            lblname = ctrl
            ctrl.ID = "lblname"
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "RedRoundBox")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllbldob() As System.Web.UI.HtmlControls.HtmlGenericControl
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("label")
            lbldob = ctrl
            ctrl.ID = "lbldob"
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "BlueRoundBox")
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "-webkit-border-radius: 13px 13px 0px 0px;display:none;")
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "        "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblAge() As System.Web.UI.HtmlControls.HtmlGenericControl
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("label")
            lblAge = ctrl
            ctrl.ID = "lblAge"
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "")
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "")
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "        "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlOpConsult() As System.Web.UI.HtmlControls.HtmlForm
            Dim form As New System.Web.UI.HtmlControls.HtmlForm()
            OpConsult = form
            form.ID = "OpConsult"
            Dim scriptManager As System.Web.UI.ScriptManager
            Dim nameLabel, dobLabel, ageLabel As System.Web.UI.HtmlControls.HtmlGenericControl
            Dim menuOrderList As System.Web.UI.WebControls.DropDownList
            Dim menuSection, visitDateLabel, closeButtonDiv, rightPanel As System.Web.UI.HtmlControls.HtmlGenericControl
            Dim progress As System.Web.UI.UpdateProgress
            Dim allergyPanel As System.Web.UI.UpdatePanel
            Dim idLabel As System.Web.UI.HtmlControls.HtmlGenericControl
            Dim parser As System.Web.UI.IParserAccessor = form
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "        "))
            scriptManager = __BuildControlScriptManager1()
            parser.AddParsedSubObject(scriptManager)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(329, 622, True))
            menuOrderList = __BuildControldrpMenuOrder()
            parser.AddParsedSubObject(menuOrderList)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl("                    " & vbCrLf & "                </div>" & vbCrLf & "                "))
            menuSection = __BuildControlmenuContainer()
            parser.AddParsedSubObject(menuSection)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(951, 2179, True))
            visitDateLabel = __BuildControllblVisitDate()
            parser.AddParsedSubObject(visitDateLabel)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "        </div>" & vbCrLf & "                    "))
            closeButtonDiv = __BuildControlDivRightCloseButton()
            parser.AddParsedSubObject(closeButtonDiv)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "            <div id=""divDictionary"" style="""" class=""LGShadow LGBorder"">" & vbCrLf & "            </div>" & vbCrLf & "            "))
            rightPanel = __BuildControldivRightPanel()
            parser.AddParsedSubObject(rightPanel)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "            "))
            progress = __BuildControlupdateProgress1()
            parser.AddParsedSubObject(progress)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "            <div id=""DivPatientInfo"" style=""margin-top: 32px;"">" & vbCrLf & "                "))
            allergyPanel = __BuildControlUpdPanelAllergy()
            parser.AddParsedSubObject(allergyPanel)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "            </div>" & vbCrLf & "        </div>" & vbCrLf & "    </div>" & vbCrLf & "        <div id=""divPantientInfoTop"" style=""position: absolute; top: 10px; right: 10%; z-index: 30; font-size: 14px; display: block;"">" & vbCrLf & "            "))
            idLabel = __BuildControllblid()
            parser.AddParsedSubObject(idLabel)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "            &nbsp;" & vbCrLf & "        "))
            nameLabel = __BuildControllblname()
            parser.AddParsedSubObject(nameLabel)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "            &nbsp;" & vbCrLf & "        "))
            dobLabel = __BuildControllbldob()
            parser.AddParsedSubObject(dobLabel)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "            &nbsp;" & vbCrLf & "        "))
            ageLabel = __BuildControllblAge()
            parser.AddParsedSubObject(ageLabel)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "        </div>" & vbCrLf & vbCrLf & "       " & vbCrLf & "    "))
            Return form
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As pr_patientrecord_aspx)
            InitializeCulture()
            Dim form As System.Web.UI.HtmlControls.HtmlForm = __BuildControlOpConsult()
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(form)
            __ctrl.SetRenderMethodDelegate(New System.Web.UI.RenderMethod(AddressOf __Render__control1))
        End Sub

        Private Sub __Render__control1(ByVal __w As System.Web.UI.HtmlTextWriter, ByVal parameterContainer As System.Web.UI.Control)
            Me.WriteUTF8ResourceString(__w, 3130, 1209, False)
            __w.Write(JsText(Request("Page")))
            __w.Write("' == ""CRSEARCHCD"" || '")
            __w.Write(JsText(Request("Page")))
            __w.Write("' == ""EMRSEARCH"" || '")
            __w.Write(JsText(Request("ExtPage")))
            __w.Write("' == ""Y"") {" & vbCrLf & "                $(""#BtnBack"").hide();" & vbCrLf & "            }" & vbCrLf & "            if ('")
            __w.Write(JsText(Request("Popup")))
            __w.Write("' == ""Y"") {" & vbCrLf & "                $(""#DivRightCloseButton"").css(""background-color"", ""rgb(109, 109, 109)"");" & vbCrLf & "                $(""#btnDialogClose"").hide();" & vbCrLf & "            }" & vbCrLf & "            if ('")
            __w.Write(JsText(Request("reqFrom")))
            __w.Write("' == ""INPatientSearch"") {" & vbCrLf & "                $(""#DivRightCloseButton"").css(""background-color"", ""rgb(109, 109, 109)"");" & vbCrLf & "                $(""#btnDialogClose"").hide();" & vbCrLf & "            }" & vbCrLf & "            if ('")
            __w.Write(JsText(Request("Summary")))
            __w.Write("' == ""Y"") {" & vbCrLf & "                $(""#divCheck,.divSelect,#btnPrintAll,#BtnBack,#divSearch"").hide();" & vbCrLf & "            }" & vbCrLf & vbCrLf & "            if ('")
            __w.Write(JsText(Request("Page")))
            __w.Write("' == ""EMROP"" || '")
            __w.Write(JsText(Request("Page")))
            __w.Write("' == ""EMRIP"" || '")
            __w.Write(JsText(Request("Page")))
            __w.Write("' == ""EMROPTREAT"" || '")
            __w.Write(JsText(Request("Page")))
            Me.WriteUTF8ResourceString(__w, 4339, 492, True)
            __w.Write(JsText(Request("Page")))
            Me.WriteUTF8ResourceString(__w, 4831, 363, True)
            __w.Write(JsText(Request("PRSERVICE")))
            __w.Write("' == ""Y"" || '")
            __w.Write(JsText(Session("UserCode")))
            Me.WriteUTF8ResourceString(__w, 5194, 4373, True)
            __w.Write(JsText(Request("ExtPage")))
            __w.Write("' == ""Y"") {" & vbCrLf & "                    window.parent.$('#divTreatmentprint').dialog('close');" & vbCrLf & "                }" & vbCrLf & "                if ('")
            __w.Write(JsText(Request("reqFrom")))
            __w.Write("' == ""ExtTrt"") {" & vbCrLf & "                    url = ""../EMR/TreatmentSummary.aspx?pt_no="" + '")
            __w.Write(JsText(Request("pt_no")))
            Me.WriteUTF8ResourceString(__w, 9567, 412, True)
            __w.Write(JsText(Request("Page")))
            __w.Write("' == ""EMROP"") {" & vbCrLf & "                        window.location.href = '../EMR/OPConsult.aspx?pt_no=' + '")
            __w.Write(JsText(Request("pt_no")))
            __w.Write("' + ""&VisitNo="" + '")
            __w.Write(JsText(Request("VisitNo")))
            __w.Write("' + ""&DoCode="" + '")
            __w.Write(JsText(Request("DoCode")))
            __w.Write("' + ""&VisitDate="" + '")
            __w.Write(JsText(Request("VisitDate")))
            __w.Write("';" & vbCrLf & "                    } else if ('")
            __w.Write(JsText(Request("Page")))
            __w.Write("' == ""EMRIP"") {" & vbCrLf & "                        window.location.href = '../EMR/IPConsult.aspx?pt_no=' + '")
            __w.Write(JsText(Request("pt_no")))
            __w.Write("' + ""&Ipno="" + '")
            __w.Write(JsText(Request("Ipno")))
            __w.Write("' + ""&DoCode="" + '")
            __w.Write(JsText(Request("DoCode")))
            __w.Write("' + ""&AdmitDate="" + '")
            __w.Write(JsText(Request("AdmitDate")))
            Me.WriteUTF8ResourceString(__w, 9979, 3401, True)
            __w.Write(JsText(Request("pt_no")))
            Me.WriteUTF8ResourceString(__w, 13380, 3378, True)
            __w.Write(JsText(Request("PRSERVICE")))
            Me.WriteUTF8ResourceString(__w, 16758, 11814, True)
            __w.Write(JsText(Request("PRSERVICE")))
            Me.WriteUTF8ResourceString(__w, 28572, 14936, True)
            parameterContainer.Controls(0).RenderControl(__w)
            __w.Write(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf)
        End Sub

        Private Shared Function JsText(ByVal value As Object) As String
            Return System.Web.HttpUtility.JavaScriptStringEncode(System.Convert.ToString(value))
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            AddWrappedFileDependencies(__fileDependencies)
            Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 1441363777
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
