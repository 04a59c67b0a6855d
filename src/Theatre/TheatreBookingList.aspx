<%@ Page Title="" Language="VB" MasterPageFile="~/Theatre/TheatreMaster.master" AutoEventWireup="false" CodeBehind="TheatreBookingList.aspx.vb" Inherits="Theatre_TheatreBookingList" %>

<asp:Content ID="Content1" ContentPlaceHolderID="head" runat="Server">
    <style>
        body
        {
            background: url(../Img/SkyDark.jpg) no-repeat center center fixed;
            -webkit-background-size: cover;
            -moz-background-size: cover;
            -o-background-size: cover;
            background-size: cover;
        }
         .DivOuter
    {
        position:fixed !important;
    }
    </style>
    <script src="../JS/TheatreBookingListing.js?1"></script>
      <script>
          
          function Refreshing() {
      //     document.getElementById('<%=btnshow.ClientID%>').click();

          }

          function MailSend() {
              document.getElementById('<%=btnMail.ClientID%>').click();
          }

          function PrintBookingList() {
              document.getElementById('<%=btnPrint.ClientID%>').click();
          }

          var HoCode = '<%=Session("HoCode")%>';
      </script>
      <script>
          var ReportHoCode = '<%=Session("HoCode")%>';
      </script>
</asp:Content>

<asp:Content ID="Content2" ContentPlaceHolderID="ContentPlaceHolder1" runat="Server">
    <asp:UpdateProgress ID="UpdateProgress1" AssociatedUpdatePanelID="UpdHome" runat="server">
        <ProgressTemplate>
            <div class="divLoadStatus" style="top: 4px;">
                Working...Please Wait...
            </div>
        </ProgressTemplate>
    </asp:UpdateProgress>
    <asp:UpdatePanel runat="server" ID="UpdHome">
        <ContentTemplate>
            <div id="divLoadStatus" class="divLoadStatus" style="display: none;">
                Refreshing....
            </div>
            <input type="button" id="BtnLoadHome" value="Home" class="NewButton" style="display: none;" runat="server" />
            <input type="hidden" id="hidLabBackDays" runat="server" />
            <input type="button" id="btnshow" runat="server" style="display: none;" />
            <div>
                            <div style="width: 90%; margin: 1% 0px 1% 4% !important; float: left;">
                        <table style="width: 100%;">
                            <tr>
                                <td>
                                    <select id="cmbWiseSelection" runat="server" class="Search" style="width: 90% !important;">
                                        <option value="IP">IP #</option>
                                        <option value="PW">Patient ID</option>
                                    </select>
                                </td>
                                <td>
                                    <input type="text" id="txtID" runat="server" class="Search" style="width: 90% !important;" placeholder="IP #" />
                                    <input type="hidden" id="hidID" runat="server" />
                                </td>
                                <td>
                                    <input type="text" id="txtPtName" runat="server" class="Search" style="width: 90% !important;" placeholder="Patient Name" />
                                </td>
                                <td>
                                    <input type="text" id="txtSurgon" runat="server" class="Search" style="width: 90% !important;" placeholder="Surgeon" />
                                </td>
                                <td>
                                    <input type="text" id="txtSurgery" runat="server" class="Search" style="width: 90% !important;" placeholder="Surgery" />
                                </td>
                            </tr>
                        </table>
                            </div>


                                <div id="DivRepeater" runat="server" style="">

                         <asp:Repeater ID="rptBookingList" runat="server">
                            <HeaderTemplate>
                                <table id="rptTbl" class="GridStyle TheatreGrid TheatreNonGroup">
                                    <thead>
                                        <tr class="GridHeader">
                                            <th style="width: 10px !important;">#
                                            </th>
                                            <th style="width: 90px !important;">PATIENT No
                                            </th>
                                            <th style="width: 350px !important;">PATIENT NAME
                                            </th>
                                            <th style="width: 150px !important;">AGE
                                            </th>
                                            <th style="width: 150px !important;">GENDER
                                            </th>
                                            <th style="width: 150px !important;">THEATRE
                                            </th>
                                            <th style="width: 200px !important;">DATE OF SURGERY
                                            </th>
                                            <th style="width: 150px !important;">DATE OF REQUEST
                                            </th>
                                            <th style="width: 200px !important;">SURGEON
                                            </th>
                                            <th style="width: 200px !important;">SURGERY
                                            </th>
                                            <th style="width: 100px !important;">Diagnosis
                                            </th>
                                            <th style="width: 300px !important;">STATUS/LEGENDS
                                                <a title="Select All" onclick="SelectAll();" style="text-decoration: none;padding:4px;" href="#" class="PToolClick">Mail <i class="fa fa-envelope-o"></i></a>
                                                <asp:CheckBox ID="chkSelectAll" runat="server" ApplyStyleSheetSkin="true" ToolTip="Select All" CssClass="SelAll" />
                                            </th>
                                        </tr>
                                    </thead>
                                    <tbody>
                            </HeaderTemplate>
                            <ItemTemplate>
                                <tr>
                                    <td style="" class="Showbookingmenu">
                                        <%# Container.ItemIndex + 1%>
                                        <input type="hidden" id="hidSlno" runat="server" value='<%# Container.ItemIndex + 1%>' />
                                        <input type="hidden" id="hidTBSlno" runat="server" value='<%# Container.DataItem("TB_SLNO") %>' />
                                        <input type="hidden" id="hidVisitNo" runat="server" value='<%# Container.DataItem("VSC_SLNOUNIQ") %>' />
                                    </td>
                                    <td style="" class="Showbookingmenu" title='<%# Container.DataItem("PatientNo") %>'>
                                        <%# TrimString(Container.DataItem("PatientNo"), 10) %>
                                        <input type="hidden" id="hidPtno" runat="server" value='<%# Container.DataItem("PatientNo") %>' />
                                    </td>
                                    <td style="" title='<%# Container.DataItem("PatientName") %>'>
                                        <span class="spnPatientName " style="width: 95px"><%# Container.DataItem("PatientName")%></span>
                                    </td>
                                    <td class="Showbookingmenu" style="" title='<%# Container.DataItem("IPNO") %>'>
                                        <%# IIf(Not CheckIPOP(Container.DataItem("IPNO"), Container.DataItem("PAT_TYPE")) = "NO", Container.DataItem("IPNO"), "")%>
                                        <input type="hidden" id="hidIPNO" runat="server" value='<%# Container.DataItem("IPNO") %>' />
                                        <input type="hidden" id="hidPatType" runat="server" value='<%# IIf(IsDBNull(Container.DataItem("PAT_TYPE")), "", Container.DataItem("PAT_TYPE")) %>' />
                                    </td>
                                    <td class="Showbookingmenu" style="">
                                        <span class="spnPatientName PatientAge" style="width: 90px" >
                                            <span>
                                            <%# Container.DataItem("Gender") + " /"%></span> <span style='color: #FF4500;'>
                                                <%# Container.DataItem("PTN_YEARAGE") %>
                                            </span><span style='margin-left: -2px;'>Y&nbsp;</span><span style='color: #FF4500;'>
                                                <%# Container.DataItem("PTN_MONTHAGE") %>
                                            </span><span style='margin-left: -2px;'>M&nbsp;</span> <span style='color: #FF4500;'>
                                                <%# Container.DataItem("PTN_DAYAGE") %>
                                            </span><span style='margin-left: -2px;'>D</span></span>
                                        <input type="hidden" id="hidGender" runat="server" value='<%# Container.DataItem("Gender") %>' />
                                        <input type="hidden" id="hidYRage" runat="server" value='<%# Container.DataItem("PTN_YEARAGE") %>' />
                                        <input type="hidden" id="hidMAge" runat="server" value='<%# Container.DataItem("PTN_MONTHAGE") %>' />
                                        <input type="hidden" id="hidDAge" runat="server" value='<%# Container.DataItem("PTN_DAYAGE") %>' />
                                    </td>
                                    <td class="Showbookingmenu " style="" title='<%# Container.DataItem("TheatreName") %>'>
                                        <span class="spnPatientName " style="width: 70px"><%# Container.DataItem("TheatreName")%></span>
                                        <input type="hidden" id="THcode" runat="server" value='<%# Container.DataItem("TheatreCode") %>' />
                                        <input type="hidden" id="THname" runat="server" value='<%# Container.DataItem("TheatreName") %>' />
                                    </td>
                                    <td class="Showbookingmenu" style="" title='<%# New GenFunction().GetDateString(If(IsDBNull(Container.DataItem("ScheduledTime")), Nothing, Container.DataItem("ScheduledTime")), "dd/MM/yyyy hh:mm tt") %>'>
                                        <%# New GenFunction().GetDateString(If(IsDBNull(Container.DataItem("ScheduledTime")), Nothing, Container.DataItem("ScheduledTime")), "dd/MM/yyyy hh:mm tt")%>
                                        <input type="hidden" id="hidSurdate" runat="server" value='<%# New GenFunction().GetDateString(If(IsDBNull(Container.DataItem("ScheduledTime")), Nothing, Container.DataItem("ScheduledTime")), "dd/MM/yyyy hh:mm:ss tt") %>' />
                                    </td>
                                    <td class="Showbookingmenu " style="" title='<%# HttpUtility.HtmlEncode(Container.DataItem("Surgon").ToString()) %>'>
                                        <span class="spnPatientName " style="width: 70px"><%# HttpUtility.HtmlEncode(Container.DataItem("Surgon").ToString()).Replace(",", "<br />")%></span>
                                        <input type="hidden" id="hidSurgon" runat="server" value='<%# Container.DataItem("Surgon") %>' />
                                        <input type="hidden" id="hidDoCode" runat="server" value='<%# Container.DataItem("DO_CODE") %>' />
                                    </td>
                                    <td style="">
                                        <img src='../img/TreatmentSum.png' id="btnTrSummary" alt="Treatment Summary" class='NewButton PToolClick'
                                            title='<%# IIf(CheckIPOP(Container.DataItem("IPNO"), Container.DataItem("PAT_TYPE")) = "NO", "Treatment Summary", "Progress Note Summary") %>' data-ptno='<%# Container.DataItem("PatientNo") %>' data-ipno='<%# Container.DataItem("IPNO") %>' data-docode='<%# Container.DataItem("DO_CODE") %>' style="margin-top: 0px; margin-left: 0px; margin-right: 0px; display: inline; height: 13px;" />
                                    </td>
                                    <td class="Showbookingmenu " title='<%# Container.DataItem("Surgery") %>' style='<%# IIf(Not IsDBNull(Container.DataItem("SurgCompltedDate")), "background-image: -webkit-linear-gradient(top, #72C21C 50%,rgba(68, 87, 0, 0.93) 100%);", "")%> ' >
                                        <img src="img/SurgeryCompleted.png"  style='<%# IIf(Not IsDBNull(Container.DataItem("SurgCompltedDate")), "width:16px;background-color: rgba(255, 255, 255, 0.88);border-radius: 15px;", "display:none;")%> '>
                                        <div id="DivMultipleSur" title="Multiple Surgery" class="Legend "                                                 
                                               style='<%# IIf(Container.DataItem("Bookcnt") > 1, "display:block; color:red; margin-top: -2px;padding:2px;float:left;width: 8px;margin-right:2px;", "display:none;")%>'>
                                                <b>M</b>
                                                </div>
                                        <span class="spnPatientName " style="width: 70px"><%# Container.DataItem("Surgery")%></span>
                                        <input type="hidden" id="hidSurgery" runat="server" value='<%# Container.DataItem("Surgery") %>' />
                                    </td>
                                    <td class="Showbookingmenu " style="" title='<%# Container.DataItem("Anc_Desc") %>'>
                                        <span class="spnPatientName " style="width: 70px"><%# Container.DataItem("Anc_Desc")%></span>
                                        <input type="hidden" id="hidAneasthesia" runat="server" value='<%# Container.DataItem("Anc_Desc") %>' />
                                    </td>
                                    <td class="Showbookingmenu " style="" title='<%# Container.DataItem("ICDDescription") %>'>
                                        <span class="spnPatientName PatientAge" style="width: 70px"><%# Container.DataItem("ICDDescription")%></span>
                                        <input type="hidden" id="hidICDdesc" runat="server" value='<%# Container.DataItem("ICDDescription") %>' />
                                    </td>
                                    <td class="Showbookingmenu selectclass" style="white-space: initial;">
                                        <img src='<%# IIf(Eval("PTC_PTTYPE") = "VI", "../Img/vip.png", IIf(Eval("PTC_PTTYPE") = "VV", "../Img/vvip.png", "")) %>' alt="" title='<%# IIf(Eval("PTC_PTTYPE") = "VI", "VIP", IIf(Eval("PTC_PTTYPE") = "VV", "VVIP", "")) %>' class="" style='height: 16px; display: <%# IIf(Eval("PTC_PTTYPE") = "NO", "none", "inline-block") %>; vertical-align: -webkit-baseline-middle;cursor:default;' />

                                        <div class="Legend OP" style='<%# IIf(CheckIPOP(Container.DataItem("IPNO"), Container.DataItem("PAT_TYPE")) = "NO", "display:inline-block;", "display:none;vertical-align:-webkit-baseline-middle;") %> cursor: default;' title="OP">
                                            OP
                                        </div>
                                        <div class="IP Legend LGShadow" style='<%# IIf(Not CheckIPOP(Container.DataItem("IPNO"), Container.DataItem("PAT_TYPE")) = "NO", "display:inline-block;", "display:none;vertical-align:-webkit-baseline-middle;") %> cursor: default;' title="IP">
                                            IP
                                        </div>
                                        <div id="divEmergency" class="LGShadow" style='<%# IIf(Container.DataItem("TBC_EMERGENCY") = "Y", "display:inline-block;", "display:none;")%>cursor: pointer; vertical-align: -webkit-baseline-middle;'>
                                            <img alt="" src="../Img/Emergency.png" title="Emergency" id="imgEmergency" runat="server"
                                                style="cursor: default; vertical-align: -webkit-baseline-middle;" />
                                        </div>
                                        <div class="NewButton" id="divEmrDiagnosis" runat="server" style="/*width: auto; float: right; */display: inline-block; padding: 1px;"
                                            title="Doctor Diagnosis View" onclick="ShowEmrDiagnosis(this);" visible='<%# Container.DataItem("EMRDIAGNOSIS") <> "-1" %>'>
                                            <img src="img/diagnosis.png" alt="diagnosis" style="margin-bottom: 0px; padding-right: 0px; height: 16px; vertical-align: -webkit-baseline-middle;" />
                                        </div>
                                        <input type="hidden" id="hidEmrdiagnosis" runat="server" value='<%# Container.DataItem("EMRDIAGNOSIS") %>' />
                                        <input type="hidden" id="hdnInsStatus" runat="server" value='<%# Container.DataItem("INS_STATUS") %>' />
                                        <div id="DivInsPending" title="Insurance Approval Pending" class="Legend LGShadow"
                                            style='<%# IIf(Container.DataItem("INS_STATUS") = "P", "display:inline-block;", "display:none;")%>cursor: default; background: white; background: white; padding: 2px; vertical-align: -webkit-baseline-middle; margin: 2px;'>
                                            IAP
                                        </div>
                                        <div id="DivInsSent" title="Insurance Sent" class="Legend LGShadow"
                                            style='<%# IIf(Container.DataItem("INS_STATUS") = "S", "display:inline-block;", "display:none;")%>cursor: default; background: white; background: white; padding: 2px; vertical-align: -webkit-baseline-middle; margin: 2px;'>
                                            IS
                                        </div>
                                        <div id="DivInsReject" title="Insurance Rejected" class="Legend LGShadow"
                                            style='<%# IIf(Container.DataItem("INS_STATUS") = "R", "display:inline-block;", "display:none;")%>cursor: default; background: white; background: white; padding: 2px; vertical-align: -webkit-baseline-middle; margin: 2px;'>
                                            IR
                                        </div>
                                        <div id="DivInsApproved" title="Insurance Approved" class="Legend LGShadow"
                                            style='<%# IIf(Container.DataItem("INS_STATUS") = "A", "display:inline-block;", "display:none;")%>cursor: default; background: white; background: white; padding: 2px; vertical-align: -webkit-baseline-middle; margin: 2px;'>
                                            IA
                                        </div>
                                        <div id="DivInsIntQryAsked" title="Internal Query Asked" class="Legend LGShadow"
                                            style='<%# IIf(Container.DataItem("INS_STATUS") = "I", "display:inline-block;", "display:none;")%>cursor: default; background: white; background: white; padding: 2px; vertical-align: -webkit-baseline-middle; margin: 2px;'>
                                            IQA
                                        </div>
                                        <div id="DivInsIntQryReplied" title="Internal Query Replied" class="Legend LGShadow"
                                            style='<%# IIf(Container.DataItem("INS_STATUS") = "E", "display:inline-block;", "display:none;")%>cursor: default; background: white; background: white; padding: 2px; vertical-align: -webkit-baseline-middle; margin: 2px;'>
                                            IQR
                                        </div>
                                        <div id="DivExtIntQryAsked" title="External Query Asked" class="Legend LGShadow"
                                            style='<%# IIf(Container.DataItem("INS_STATUS") = "Q", "display:inline-block;", "display:none;")%>cursor: default; background: white; background: white; padding: 2px; vertical-align: -webkit-baseline-middle; margin: 2px;'>
                                            EQA
                                        </div>
                                        <div id="DivExtIntQryReplied" title="External Query Replied" class="Legend LGShadow"
                                            style='<%# IIf(Container.DataItem("INS_STATUS") = "D", "display:inline-block;", "display:none;")%>cursor: default; background: white; background: white; padding: 2px; vertical-align: -webkit-baseline-middle; margin: 2px;'>
                                            EQR
                                        </div>
                                        <img src="../img/calendar.png" style="<%# IIf(Container.DataItem("TBC_RESCHEDULE") = "N", "display:none;", "display:inline-block;")%>background: white; padding: 1px; vertical-align: -webkit-baseline-middle; cursor: default;"
                                            title="Rescheduled" />                                        
                                    </td>
                                    <td class="selectclass" style="text-align: center;">
                                        <asp:CheckBox ID="chkRoWSelect" runat="server" ApplyStyleSheetSkin="true" Style="" class="chkmailClass" />
                                    </td>
                                </tr>
                            </ItemTemplate>
                            <FooterTemplate>
                                </tbody>
                            </table>
                            </FooterTemplate>
                        </asp:Repeater>
 

                    </div>
                    <div class="divSummery">
                        <div class="SummaryMain" onclick="activateFilterSearch(this,'PTC_PTTYPE=\'VV\'');">
                            <div id="divVvipReq" runat="server" class="SummaryCount">0</div>
                        <div class="SummaryNote">VVIP Requests</div>
                        <asp:RadioButton ID="radVvip" ApplyStyleSheetSkin="true" GroupName="Summery" runat="server" Style="display: none;" />
                    </div>
                    <div class="SummaryMain" onclick="activateFilterSearch(this,'PTC_PTTYPE=\'VI\'');">
                        <div id="divVipreq" runat="server" class="SummaryCount">0</div>
                        <div class="SummaryNote">VIP Requests</div>
                        <asp:RadioButton ID="radVip" ApplyStyleSheetSkin="true" GroupName="Summery" runat="server" Style="display: none;" />
                        </div>
                        <div class="SummaryMain" onclick="activateFilterSearch(this,'sclass=\'High Priority\'');">
                            <div id="divHpReq" runat="server" class="SummaryCount">0</div>
                        <div class="SummaryNote">High Priority Requests</div>
                        <asp:RadioButton ID="radHp" ApplyStyleSheetSkin="true" GroupName="Summery" runat="server" Style="display: none;" />
                    </div>
                    <div class="SummaryMain" onclick="activateFilterSearch(this,'IPNO is not NULL');">
                        <div id="divipreq" runat="server" class="SummaryCount">0</div>
                        <div class="SummaryNote">IP Requests</div>
                        <asp:RadioButton ID="radIp" ApplyStyleSheetSkin="true" GroupName="Summery" runat="server" Style="display: none;" />
                    </div>
                    <div class="SummaryMain" onclick="activateFilterSearch(this,'IPNO is NULL');">
                        <div id="divopreq" runat="server" class="SummaryCount">0</div>
                        <div class="SummaryNote">OP Requests</div>
                        <asp:RadioButton ID="radOp" ApplyStyleSheetSkin="true" GroupName="Summery" runat="server" Style="display: none;" />
                    </div>
                    <div class="SummaryMain" onclick="activateFilterSearch(this,'TBC_EMERGENCY=\'Y\'');">
                        <div id="divEmerg" runat="server" class="SummaryCount">0</div>
                        <div class="SummaryNote">Emergency Requests</div>
                        <asp:RadioButton ID="radEmergency" ApplyStyleSheetSkin="true" GroupName="Summery"
                                runat="server" Style='display: none;' />
                    </div>
                    <div class="SummaryMain" onclick="activateFilterSearch(this,'All');" id="DivTot">
                        <div id="divtotReq" runat="server" class="SummaryCount">0</div>
                        <div class="SummaryNote">Total Requests</div>
                        <asp:RadioButton ID="radTotal" ApplyStyleSheetSkin="true" GroupName="Summery" runat="server"
                                Checked="true" Style='display: none;' />
                        <input type="hidden" id="hdnTotTxt" runat="server" value="" />
                    </div>
                </div>
            </div>


            <iframe id="PrintFrameForEntryPage" style="width: 100%; display: none"></iframe>
            <input type="hidden" id="hidFRMdt" runat="server" value="" />
            <input type="hidden" id="hidTOdt" runat="server" value="" />
            <input type="hidden" id="hidfilter" runat="server" value="" />
            <div id="MailDiv" style="display: none;">
                <asp:UpdateProgress ID="updMailProgress" AssociatedUpdatePanelID="updMail" runat="server">
                    <ProgressTemplate>
                        Mail Sending .... Wait
                    </ProgressTemplate>
                </asp:UpdateProgress>
                <asp:UpdatePanel runat="server" ID="updMail">
                    <ContentTemplate>
                        <table style="width:100%;">
                            <tr>
                                <td>
                                    <asp:DropDownList runat="server" ApplyStyleSheetSkin="true" Style="" ID="DRPdesig">
                                        <asp:ListItem Text="Doctor" Value="D"></asp:ListItem>
                                        <asp:ListItem Text="Nurse" Value="N"></asp:ListItem>
                                    </asp:DropDownList>
                                </td>
                                 <td>
                                    <asp:Label runat="server" ApplyStyleSheetSkin="true" ID="Label1" Style="">E-mail</asp:Label>
                                </td>
                                <td>
                                    <asp:Label runat="server" ApplyStyleSheetSkin="true" ID="LBLerrEmail" CssClass="UserName" Style="padding: 5px; font-size: 8pt; color: #000;">Note : Those who have e-mail are available in drop down</asp:Label>
                                </td>
                            </tr>
                            <tr>
                                <td colspan="3">
                                    <input type="text" id="txtDesigName" placeholder="Name" autocomplete="off" style="width: 95%;" />
                                    <div id="divDesigList"></div>
                                </td>
                            </tr>
                        </table>
                    </ContentTemplate>
                    <Triggers>
                        <asp:PostBackTrigger ControlID="btnMail" />
                    </Triggers>
                </asp:UpdatePanel>
                <table style="width: 100%;">
                    <tr>
                        <td>
                            <input type="button" id="btnMail" runat="server" style="display: none;" /><input type="button" id="btnPrint" runat="server" style="display: none;" />
                            <input type="button" value="Mail" class="NewButton" onclick="MailSend();" /><input type="button" value="Print" class="NewButton" onclick="PrintBookingList();" />
                        </td>
                    </tr>
                </table>
            </div>
            <div id="printFrameDiv" style="width: 800px; top: 228px; left: 400px; display: none;">
                <div id="printcontent" runat="server" style="position: fixed; margin-left: -27.5%; margin-top: 34px; width: 500px">
                </div>
            </div>
            <input type="button" id="btnRefreshs" runat="server" style="display: none;" value="Refresh" clientidmode="Static" />
           
                <div class="DivCountSummary">
                Vip Count
                <span id="SpnVip" runat="server" style="" class="Datacount">10</span>
                <br />
                VVip Count
                <span id="SpnVVip" runat="server" class="Datacount">10</span>
                <br />
                OP Count
                <span id="SpnOp" runat="server" style="" class="Datacount">10</span>
                <br />
                IP Count
                <span id="SpnIp" runat="server" style="" class="Datacount">10</span>
                </div>

                <div id="DivEmrgency" style="cursor: default; background: white; padding: 0px;" class="Legend " title="Emergency">
                    <div style="margin-left: 0px; margin-bottom: 0px; padding: 1px;" id="imgEmergency" runat="server">
                        <img src="../Img/Emergency.png" />Emergency
                    </div>
                    <span id="SpnEmerg" runat="server" class="Datacount" style="">10</span>
                Emergency Count
            </div>

                  <input type="hidden" id="hidEmail" runat="server" value="" />
                    <input type="hidden" id="hidDesigCode" runat="server" value="" />
                    <input type="hidden" id="hidDesigDesc" runat="server" value="" />
            <input type="hidden" id="hidFocus" runat="server" value="" />
             
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
