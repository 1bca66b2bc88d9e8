<%@ Page Language="VB" AutoEventWireup="false" Inherits="BloodBank_CrossMatchMarking" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <title>Crossmatch marking</title>
    <script>
        function $(selector) { return document.querySelector(selector); }
        function SetDialog() { document.getElementById('divRequests').style.display = 'block'; }
        function ShowError(title, message) { document.getElementById('divMessage').innerText = title + ': ' + message; }
        function OpenCancel(bagNo) {
            if (!confirm('Cancel the crossmatch marking of bag ' + bagNo + '?')) return;
            PageMethods.ConfirmCancel(document.getElementById('HidCancelSlno').value, function (result) {
                if (result == 'S') document.getElementById('BtnShow').click();
                else ShowError('Error', result == 'E' ? 'Session expired, please sign in again' : 'Failed to cancel marking');
            });
        }
    </script>
</head>
<body>
<form id="form1" runat="server">
<asp:ScriptManager ID="ScriptManager1" runat="server" EnablePageMethods="true" />
<asp:UpdatePanel ID="UPDpanel" runat="server"><ContentTemplate>
    <div id="divMessage"></div>
    <div id="divRequests" style="display:none">
        <h3>Pending blood requests</h3>
        <table>
            <tr><th>#</th><th>Request</th><th>Patient</th><th>Component</th><th>Group</th><th></th></tr>
            <asp:Repeater ID="rptBloodBagStock" runat="server"><ItemTemplate>
            <tr><td><%# Container.ItemIndex + 1 %></td><td><%# Eval("RequestCode") %></td><td><%# Eval("PatientID") %></td>
                <td><%# Eval("RequstedComponents").ToString().Replace("-nbsp-", " - ") %></td><td><%# Eval("BLOODGROUP") %></td>
                <td><asp:LinkButton ID="lnkOpen" runat="server" CommandName="EditItem" CommandArgument='<%# Eval("RequestCode") & "?" & Eval("BC_CODE") %>' Text="Open" /></td></tr>
            </ItemTemplate></asp:Repeater>
        </table>
        <input type="button" id="btnClose" runat="server" value="Close" onclick="document.getElementById('divRequests').style.display='none'" />
    </div>
    <input type="button" id="btnViewpendingRequests" value="Pending requests" onclick="SetDialog()" />
    <input type="button" id="btnclearcontent" runat="server" value="Clear" onclick="location.href='CrossMatchMarking.aspx'" />
    <input type="hidden" id="hidComponent" runat="server" />
    <input type="hidden" id="hidReqNo" runat="server" />
    <input type="hidden" id="HidCancelSlno" runat="server" />
    <input type="hidden" id="hidGroup" runat="server" />
    <input type="hidden" id="hidBagno" runat="server" />
    <h3 id="divPatientTitle" runat="server">Patient</h3>
    Patient No <input type="text" id="txtPtno" runat="server" /> <input type="button" id="BtnShow" runat="server" value="Show marked bags" />
    <div>Name: <span id="divName" runat="server"></span></div>
    <div>Sex/Age: <span id="divgender" runat="server"></span></div>
    <div>Address: <span id="divadd" runat="server"></span></div>
    <h3>Request</h3>
    <div>Component: <span id="divcomp" runat="server"></span></div>
    <div>Bag volume: <span id="divbagVolume" runat="server"></span></div>
    <div>Group: <span id="divgroup" runat="server"></span></div>
    <div>Expiry type: <span id="divExpirytype" runat="server"></span></div>
    <div>Limit days: <span id="divlimitDays" runat="server"></span></div>
    Blood bag <input type="text" id="txtBloodBag" runat="server" oninput="document.getElementById('hidBagno').value = this.value" />
    <input type="checkbox" id="chkAllComponent" runat="server" /> All components
    <input type="button" id="BtnMarkForCrossmatch" runat="server" value="Mark for crossmatch" />
    <div id="DivBagDerails" runat="server">
        <table>
            <tr><th>#</th><th>Bag</th><th>Component</th><th>Group</th><th>Expiry</th><th></th></tr>
            <asp:Repeater ID="RptMarkingbags" runat="server"><ItemTemplate>
            <tr><td><%# Eval("SLNO") %></td><td><%# Eval("BagNo") %></td><td><%# Eval("Component") %></td><td><%# Eval("BloodGroup") %></td><td><%# Eval("Expiry") %></td>
                <td><asp:LinkButton ID="lnkCancel" runat="server" CommandName="EditItem" CommandArgument='<%# Eval("SLNO") & ";" & Eval("BagNo") %>' Text="Cancel" /></td></tr>
            </ItemTemplate></asp:Repeater>
        </table>
    </div>
</ContentTemplate></asp:UpdatePanel>
</form>
</body>
</html>
