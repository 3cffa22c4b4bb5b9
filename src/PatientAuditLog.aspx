<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="PatientAuditLog.aspx.vb" Inherits="OP_PatientAuditLog" EnableEventValidation="false" %>

<!DOCTYPE html>

<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>Patient Audit Log</title>
    <link href="../css/EMRStyle.css" rel="stylesheet" type="text/css" />
    <link href="../css/EMRPatientRecord.css" rel="stylesheet" type="text/css" />
    <link href="../node_modules/jquery-ui-themes/themes/cupertino/jquery-ui.min.css" rel="stylesheet" type="text/css" />
    <script src="../node_modules/jquery/dist/jquery.min.js" type="text/javascript"></script>
    <script src="../node_modules/jquery-ui-dist/jquery-ui.min.js" type="text/javascript"></script>
   
    <style>
        .divrptAuditLog {
            float: left;
            width: 100%;
            position: relative;
            overflow-y:scroll;
            height: 450px;
        }

        .divrptAuditLog TR:nth-child(even){
            float: left;
            width: 100%;
            position: relative;
            background-color:ghostwhite;
        }

        .spnPatientName {
            white-space: nowrap;
            overflow: hidden;
            text-overflow: ellipsis;
            width: 100%;
            display: inline-block;
        }

        table tr td {
            padding:5px;
        }
    </style>
    <script type="text/javascript">
        function DateFunction() {
            $('#txtFrom, #txtTo').attr('readonly', 'readonly').datepicker({ dateFormat: 'dd/mm/yy' });
        }
        function SetDatatable() {
            $('#divrptAuditLog').css({ 'overflow-y': 'scroll', 'height': '450px' });
        }
        function ShowError(title, message) {
            alert(title + ': ' + message);
        }
        function PrintLabOutput(from, to, module, activity, patientId, ipNo) {
            var table = $('#tbldayEndSettle').clone();
            table.find('tr:last').show();
            var filters = $('<p>').text('From: ' + from + '  To: ' + to + '  Module: ' + (module || 'All') + '  Activity: ' + (activity || 'All') +
                '  Patient ID: ' + patientId + '  IP #: ' + ipNo);
            var win = window.open('', '_blank');
            win.document.write('<html><head><title>Patient Audit Log</title></head><body><h3>Patient Audit Log</h3>' +
                filters[0].outerHTML + (table.length ? table[0].outerHTML : '') + '</body></html>');
            win.document.close();
            win.print();
        }
        function ConvertNumber(field, method, name) {
            if (field.value.length == 0) return;
            var data = {};
            data[name] = field.value;
            $.ajax({ type: 'POST', url: 'PatientAuditLog.aspx/' + method, contentType: 'application/json; charset=utf-8',
                data: JSON.stringify(data), dataType: 'json', success: function (r) { field.value = r.d; } });
        }
        function GetPatientNumber(field) { ConvertNumber(field, 'PatientNoConvert', 'Ptno'); }
        function GetIpNumber(field) { ConvertNumber(field, 'GetIpNumber', 'Ipno'); }
    </script>
</head>
<body style="margin: 0 auto;">
    <form id="form1" runat="server">
        <asp:ScriptManager ID="scrpt" runat="server"></asp:ScriptManager>
        <div class="divMainContainer">
            <div>
                <div class="divRowContainer">
             
                <asp:UpdatePanel ID="UpdPanelAnto" runat="server" >
                    <ContentTemplate>
                        <table width="100%">
                            <tr>
                                <td style="width:5%">
                                Module
                                </td>
                                <td style="width:5%">
                                        <asp:DropDownList ID="ddlModule" runat="server" style="width:100%" TabIndex ="1">
                                            
                                    </asp:DropDownList>
                                    </td>
                                    <td style="width:10%">
                                        <select id="ddlActivity" runat="server" style="width: 100%;" TabIndex="2" >
                                              <option value="" Selected="true">All</option> 
                                             <option value="M" >Modify</option> 
                                             <option value="C" >Cancel</option> 
                                    </select>
                                    </td>
                                    <td style="width:5%">
                                         <input id="txtFrom" type="text" runat="server" style="width: 70px;" TabIndex="3" autocomplete="off" readonly />
                                    </td>
                                        <td style="width:5%">
                                        <input id="txtTo" type="text" runat="server" style="width: 70px;" TabIndex="4" autocomplete="off" readonly />
                                    </td>
                                    
                                    <td style="width:10%">
                                        <input id="txtPateintNo" runat="server" style="width: 100px;" placeholder="Patient ID"
                                                           onblur="GetPatientNumber(this);" TabIndex="5" />
                                    </td>
                                    <td style="width:10%">
                                        <input id="txtPatientIpNo" type="text" runat="server" style="width: 100%;box-sizing:border-box"  placeholder="IP #" onblur="GetIpNumber(this);" TabIndex="6"/>
                                    </td>
                                      <td  style="width:3%;text-align:right">
                                        <input type="button" id="btnSearch"  runat="server" class="NewButton" value="Search [Alt+R]"  accesskey="r" style="min-width:120px;height:30px" TabIndex="7"/>
                                    </td>
                                    <td  style="width:10%">
                                         <button id="btnClear" runat="server" type="button" class="NewButton"  style="height: 30px; "
                                                            accesskey="c">
                                            Clear [ALT+C]</button>
                                    </td>
                            </tr>
                        </table>
                        <asp:UpdateProgress ID="divLoadMessage" runat="server">
                             <ProgressTemplate>
                                 <div class="divLoadStatus">
                                    <b> Processing.. Please Wait... </b>
                                 </div>
                             </ProgressTemplate>
                         </asp:UpdateProgress>
                    <!--Data Loading Portion-->
                    <div style=" width: 100%;" id="divrptAuditLog">
                        <asp:Repeater ID="rptAuditLog" runat="server" >
                            <HeaderTemplate>
                                <table  width="100%" style="border: 1px solid #000 !important;" id="tbldayEndSettle" border="1">
                                    <tr  style="background-color: #8698c2;text-align: center;font-weight: 600;color: #000;">
                                        <td style="width: 5%;">
                                            S.No
                                        </td>
                                        <td style="width: 5%;">
                                            Module 1
                                        </td>
                                        <td style="width: 5%;">
                                            Module 2
                                        </td>
                                        <td style="width: 5%;">
                                            Date
                                        </td>
                                        <td style="width: 5%;">
                                            Time
                                        </td>
                                        <td style="width: 5%;">
                                            Reference #
                                        </td>
                                        <td style="width: 5%;">
                                            Activity #
                                        </td>
                                        <td style="width: 5%;">
                                            Patient ID
                                        </td>
                                        <td style="width: 10%;">
                                            IP #
                                        </td>
                                        <td style="width: 10%;">
                                            Activity
                                        </td>
                                        <td style="width: 10%;">
                                            Before
                                        </td>
                                        <td style="width: 5%;">
                                            After
                                        </td>
                                        <td style="width: 5%;">
                                            User
                                        </td>
                                    </tr>
                            </HeaderTemplate>
                            <ItemTemplate>
                                <tr>
                                    <td style="width: 2%;text-align:center">
                                        <%# Container.ItemIndex + 1 %>
                                    </td>
                                    <td style="width: 5%;" title=' <%# Container.DataItem("Module") %>'>
                                      <span class="spnPatientName">  <%# Container.DataItem("Module") %></span>
                                    </td>
                                    <td style="width: 5%;" title='<%# CType(Container.DataItem("APD_DATE"), DateTime).ToString("dd/MM/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture) %>'>
                                        
                                     <span class="spnPatientName">   <%# CType(Container.DataItem("APD_DATE"), DateTime).ToString("dd/MM/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture) %></span>
                                    </td>
                                    <td style="width: 5%;" title='<%# Container.DataItem("APC_DOCNO") %>'>
                                      <span class="spnPatientName">  <%# Container.DataItem("APC_DOCNO") %> </span>
                                    </td>
                                    <td style="width: 5%;" title='<%# Container.DataItem("PT_NO") %>'>
                                     <span class="spnPatientName">   <%# Container.DataItem("PT_NO") %></span>
                                    </td>
                                    <td style="width: 5%;" title='<%# Container.DataItem("IPNO") %>'>
                                      <span class="spnPatientName">  <%# Container.DataItem("IPNO") %></span>
                                    </td>
                                    <td style="width: 5%;" title='<%# Container.DataItem("APC_TYPE") %>'>
                                     <span class="spnPatientName">   <%# Container.DataItem("APC_TYPE") %></span>
                                    </td>
                                    <td style="width: 5%;" title='<%# Container.DataItem("ACTION") %>'>
                                      <span class="spnPatientName">  <%# Container.DataItem("ACTION") %></span>
                                    </td>
                                    <td style="width: 10%; word-break:break-all !important; white-space:normal;" title=' <%# Container.DataItem("APC_BEFORE") %> '>
                                     <span class="spnPatientName">  <%# Container.DataItem("APC_BEFORE") %> </span>
                                    </td>
                                    <td style="width: 10%;  word-break:break-all !important;  white-space:normal;" title='<%# Container.DataItem("APC_AFTER") %>'>
                                      <span class="spnPatientName">  <%# Container.DataItem("APC_AFTER") %></span>
                                    </td>
                                    <td style="width: 5%;" title=' <%# Container.DataItem("user") %>'>
                                      <span class="spnPatientName">  <%# Container.DataItem("user") %> </span>
                                    </td>
                                </tr>

                            </ItemTemplate>
                            <FooterTemplate>
                            <tr style="display:none;">
                          <td>  Generated By :   <%=Session("UserName") %> </td> <td></td> <td></td> <td></td> <td></td> <td></td> <td></td> <td></td> <td></td> <td></td>  <td></td>
                            </tr>
                                </tbody></table>
                            </FooterTemplate>
                        </asp:Repeater>
                    </div>
                    <div id="divNoData" style="display:none;">No records found.</div>
                    </ContentTemplate>
                    <Triggers>
                                <asp:PostBackTrigger ControlID="btnExportExcel" />
                    </Triggers>
                </asp:UpdatePanel>
                     <br />
                </div></div>
                  <div class="divBtnContainer">
                            <input type="button" id="btnExportExcel" value="Export To Excel" runat="server" class="NewButton" style="height:30px;" />
                       
                          
                              <button id="btnPrint" class="NewButton" accesskey="P" style="width: 100px; height: 30px;" runat="server">
                    <u>P</u>rint [Alt+P]</button>
                              <asp:Button ID="btClose" runat="server" class="NewButton"
                        AccessKey="O" Text="Close [Alt+O]" Style="height:30px;" UseSubmitBehavior="false" OnClientClick="window.close(); return false;" />
                  </div>
        </div>
    </form>
</body>
</html>
