// Browser functions that the eLeave pages call by name, and the signature pad.

// An alert box over the page: title, message and a Bootstrap look by icon (success, warning, ...).
function SendAlertJS(title, msg, icon) {
    var kind = icon === 'success' ? 'success' : (icon === 'info' ? 'info' : 'warning');
    var box = $('<div class="alert alert-' + kind + ' alert-dismissible eleave-alert" role="alert" ' +
        'style="position:fixed;top:60px;left:50%;transform:translateX(-50%);z-index:20000;min-width:320px;">' +
        '<button type="button" class="close" data-dismiss="alert">&times;</button><strong></strong> <span></span></div>');
    box.find('strong').text(title);
    box.find('span').html(msg);
    $('body').append(box);
}

// Downloads the file at url.
function SaveToDisk(url) {
    var a = document.createElement('a');
    a.href = url;
    a.download = url.split('/').pop();
    document.body.appendChild(a);
    a.click();
    document.body.removeChild(a);
}

// Shows the server's authorization choice in the optAuth list.
function setAuth(value) {
    $('input[name$="optAuth"]').each(function () {
        this.checked = (this.value.toUpperCase() === String(value).toUpperCase());
    });
}

// The signature pad: a canvas whose drawing is kept, as base64 PNG without the "data:" prefix,
// in the hidden field byteImgSignature after every stroke.
function initSignaturePad() {
    var canvas = document.getElementById('signaturePad');
    var field = $('input[id$="byteImgSignature"]')[0];
    if (!canvas || !field) return;
    var ctx = canvas.getContext('2d');
    var drawing = false;
    function save() { field.value = canvas.toDataURL('image/png').replace(/^data:image\/png;base64,/, ''); }
    function clear() {
        ctx.fillStyle = '#fff';
        ctx.fillRect(0, 0, canvas.width, canvas.height);
        save();
    }
    function point(e) {
        var r = canvas.getBoundingClientRect();
        var t = e.touches ? e.touches[0] : e;
        return { x: (t.clientX - r.left) * canvas.width / r.width, y: (t.clientY - r.top) * canvas.height / r.height };
    }
    function start(e) { drawing = true; var p = point(e); ctx.beginPath(); ctx.moveTo(p.x, p.y); e.preventDefault(); }
    function move(e) {
        if (!drawing) return;
        var p = point(e);
        ctx.lineWidth = 2.5; ctx.lineCap = 'round'; ctx.strokeStyle = '#000';
        ctx.lineTo(p.x, p.y); ctx.stroke();
        e.preventDefault();
    }
    function end() { if (drawing) { drawing = false; save(); } }
    canvas.addEventListener('mousedown', start);
    canvas.addEventListener('mousemove', move);
    window.addEventListener('mouseup', end);
    canvas.addEventListener('touchstart', start);
    canvas.addEventListener('touchmove', move);
    canvas.addEventListener('touchend', end);
    $('#btnClearSignature').on('click', function () { clear(); return false; });
    clear();
}

$(initSignaturePad);

// Mono writes a tab before the text of a multi-line text box; without this the browser would
// post it back as part of the text.
$(function () { $('textarea').each(function () { this.value = this.value.replace(/^\t+/, ''); }); });

// The ModalPopupExtender popups lie outside the Bootstrap modals: an open modal must not take the
// focus back from a popup's text boxes.
$.fn.modal.Constructor.prototype.enforceFocus = function () { };
