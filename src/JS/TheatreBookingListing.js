// Browser side of Theatre/TheatreBookingList.aspx: date range, summary boxes, search, diagnosis, mail dialog and print.

// From and to date fields in #CurDate; a change puts the dates into hidFRMdt and hidTOdt and shows the list again.
// The page's code calls it first after every load and post-back, so it also readies the mail dialog, which that code may close.
function DrawDTCntrls(frmDate, toDate) {
    $('#MailDiv').dialog({ autoOpen: false, title: 'Theatre Booking List', modal: true, width: 520, appendTo: $('#MailDiv').parent() });
    $('#CurDate').html('From <input type="text" id="txtFrmDate" size="10" /> To <input type="text" id="txtToDate" size="10" />');
    $('#txtFrmDate').val(frmDate);
    $('#txtToDate').val(toDate);
    $('#txtFrmDate, #txtToDate').datepicker({ dateFormat: 'dd/mm/yy' }).change(function () {
        $('[id$=hidFRMdt]').val($('#txtFrmDate').val());
        $('[id$=hidTOdt]').val($('#txtToDate').val());
        $('[id$=_btnshow]').click();
    });
}

// A summary box: narrows the list to the box's filter.
function activateFilterSearch(box, filter) {
    $(box).find('input[type=radio]').prop('checked', true);
    $('[id$=hidfilter]').val(filter);
    $('[id$=_btnshow]').click();
}

// The patient number as it is stored, when the search is by Patient ID.
function formatPtno() {
    var txtID = $('[id$=txtID]');
    if ($('[id$=cmbWiseSelection]').val() == 'PW' && $.trim(txtID.val()).length > 0) {
        PageMethods.PatientNoConvert(txtID.val(), function (ptno) { txtID.val(ptno); });
    }
}

function ShowEmrDiagnosis(element) {
    $('<div></div>').text($(element).closest('td').find('[id*=hidEmrdiagnosis]').val())
        .dialog({ title: 'Doctor Diagnosis', modal: true, width: 400, close: function () { $(this).dialog('destroy').remove(); } });
}

// The header's Mail link: the dialog to mail or print the ticked bookings.
function SelectAll() {
    $('#MailDiv').dialog('open');
}

// The list of doctors or nurses whose name holds what is typed.
function LoadDesignations() {
    var name = $.trim($('#txtDesigName').val());
    $('[id$=hidEmail], [id$=hidDesigCode], [id$=hidDesigDesc]').val('');
    if (name.length == 0) {
        $('#divDesigList').empty();
        return;
    }
    PageMethods.LoadAjax({ Type: 'Desig', Who: $('[id$=DRPdesig]').val(), sFilter: name }, function (html) { $('#divDesigList').html(html); });
}

function InsertNurseORDoctors(name, code, email) {
    $('[id$=hidDesigDesc]').val(name);
    $('[id$=hidDesigCode]').val(code);
    $('[id$=hidEmail]').val(email);
    $('#txtDesigName').val(name);
    $('#divDesigList').empty();
}

// Prints the bookings whose TB_SLNO is in selectedRows (a list ending in ",") through PrintFrameForEntryPage.
function printIt(selectedRows) {
    var slnos = selectedRows.split(',');
    var table = $('#rptTbl').clone();
    table.find('tbody tr').filter(function () { return $.inArray($(this).find('[id*=hidTBSlno]').val(), slnos) < 0; }).remove();
    table.find('input, .PToolClick').remove();
    var frame = document.getElementById('PrintFrameForEntryPage');
    var doc = frame.contentWindow.document;
    doc.open();
    doc.write('<html><head><title>Theatre Booking List</title></head><body>' + $('<div></div>').append(table).html() + '</body></html>');
    doc.close();
    frame.contentWindow.focus();
    frame.contentWindow.print();
}

// After every load and post-back: the element that hidFocus names gets the focus.
function pageLoad() {
    var focus = $('[id$=hidFocus]').val();
    if (focus) {
        $(focus).focus();
    }
}

$(document).on('change', '.SelAll input[type=checkbox]', function () {
    $('.chkmailClass input[type=checkbox]').prop('checked', this.checked);
});
$(document).on('keydown', 'input.Search', function (e) {
    if (e.which == 13) {
        e.preventDefault();
        $('[id$=_btnshow]').click();
    }
});
$(document).on('change', 'select.Search', function () {
    $('[id$=hidID]').val('');
    $('[id$=txtID]').attr('placeholder', $(this).find('option:selected').text());
});
$(document).on('keyup', '#txtDesigName', LoadDesignations);
$(document).on('change', '[id$=DRPdesig]', LoadDesignations);
