<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="../admissionrequistion.aspx.vb" Inherits="Casualty_AdmissionRequistion" %>

<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">

<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>Admission Requisition</title>
    <link href="../css/EMRPatientRecord.css" rel="stylesheet" type="text/css" />
    <link href="../css/NSStyle.css" rel="stylesheet" type="text/css" />
    <link href="../css/EMRStyle.css" rel="stylesheet" type="text/css" />
    <link href="../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css" rel="stylesheet" type="text/css" />
    <link href="../CSS/jquery.datetimepicker.css" rel="stylesheet" type="text/css" />
    <script src="../Scripts/jquery-1.10.2.js" type="text/javascript"></script>
    <script src="../Scripts/Site.js" type="text/javascript"></script>

</head>
<body>
    <form id="form1" runat="server">
    <script type="text/javascript">

        Sys.Application.add_load(BindEventHandlers);
        function BindEventHandlers() {
            $('#btnSave').off('click').click(function () {
               
                var ID = [];
               
                $('#Rptrpatientlist  tr').each(function (index) {
                    
                    
                    if ($(this).find('[id*=chkReqClose]').prop('checked') == true) {
                        alert("Admission Requistion has been closed");
                        return false;
                    }
                });
            });
            
        }
        
       
    </script>
    
    <asp:ScriptManager ID="ScriptManager1" runat="server">
    </asp:ScriptManager>
  
    <asp:UpdateProgress ID="updateProgress1" runat="server">
        <ProgressTemplate>
            <div class="divLoadStatus" style="top: 40px">
                Working...Please Wait...</div>
        </ProgressTemplate>
    </asp:UpdateProgress>
    <div id="SummaryDiv" style="padding:0px;width:99.8%">
        <div style="width: 100%;">
         <div  style="height: 35px;">
              
            </div>
<asp:UpdatePanel ID="UpdatePanel1" runat="server">
    <ContentTemplate>
                    <div id="DivPatLst" style="width: 100%;padding-left:0%;background-color:White" >

                        <asp:Repeater ID="Rptrpatientlist" runat="server">
                            <HeaderTemplate>
                                <table id="Rptrpatientlist" style="width: 100%;"> <tbody>
                            </HeaderTemplate>
                            <ItemTemplate>
                                   
                                        <tr class="ClassReqRow">
                                        <td style="width: 1%"></td>
                                        <td class="tblRwIndx" style="width: 2%">
                                        <%# Container.ItemIndex + 1 %>
                                    </td>
                                            <td style="width: 10%;">
                                            <%# Eval("VRD_DATE", "{0:d/MM/yyyy hh:mm:ss tt}") %>                                             
                                            </td>
                                            <td style="width: 10%;">
                                                <%# Container.DataItem("PT_NO") %>
                                            </td>
                                            <td style="width: 15%;">
                                                <%# Container.DataItem("SAC_ALIAS") %> 
                                                <%# Container.DataItem("PTC_PTNAME") %>
                                            </td>
                                          
                                            <td style="width: 10%;">
                                              Dr.  <%# Container.DataItem("RefferedTo") %>
                                            </td>
                                              <td style="width: 10%;">
                                              Dr.   <%# Container.DataItem("RefferedBy") %>
                                            </td>
                                            <td style="width: 10%;">
                                                <%# Container.DataItem("VRD_VISITDATE") %>
                                            </td>
                                            <td id="tdRemarks" style="width: 10%;">
                                            <label><%# Container.DataItem("VRC_REMARKS") %></label>
                                                

                                                <%#IIf(Container.DataItem("VSC_TYPE") = "P", "<span class='Priority'><b>OB<b></span>", "") %>

                                             

                                            </td>
                                            <td style="width: 10%; text-align: center;">
                                                <input type="checkbox" id="chkReqClose" style="vertical-align: middle;" runat="server" />
                                                <asp:HiddenField ID="hidremark" runat="server" Value='<%# Eval("VRC_REMARKS") %>' />
                                                <asp:HiddenField ID="hdClosdusercode" runat="server" Value='<%# Eval("VRC_CLOSEDUSCODE") %>' />
                                                <input type="hidden" id="hdslno" runat="server" value='<%# Eval("VRQ_SLNO") %>' />
                                                <input type="hidden" id="hidptno" runat="server" value='<%# Eval("PT_NO") %>' />
                                            </td>
                                        </tr>
                                   
                                </ItemTemplate>
                                 <FooterTemplate>
                                    </tbody> </table> 
                                </FooterTemplate>

                        </asp:Repeater>
                    
                  </div>
                        <div id="DivINSLst" runat="server" style="position: absolute; top: 40%; left: 20%;
        width: 50%; height: 25%; display: none;" class="LGBorder LGShadow">
    </div>
                </ContentTemplate>
            <Triggers>
                <asp:AsyncPostBackTrigger ControlID="btnRefresh" EventName="ServerClick" />
                <asp:AsyncPostBackTrigger ControlID="btnSave" EventName="Click" />
            </Triggers>
</asp:UpdatePanel>

                </div>
        <input type="button" id="btnRefresh" class="NewButton" runat="server" value="Refresh" />
        <input type="button" id="btSave" class="NewButton" value="Save" style="display: none;" />
        <asp:Button ID="btnSave" runat="server" CssClass="NewButton" 
            Text="Save [Alt+S]" Style="margin-right: 40px;" UseSubmitBehavior="false" 
            AccessKey="S" />
    </div>
    </form>
</body>
</html>
