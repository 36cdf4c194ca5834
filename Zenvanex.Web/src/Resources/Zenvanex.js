// Zenvanex.js: the client helpers of Zenvanex.Web pages (web resource "Zenvanex.js").
var Zenvanex = window.Zenvanex || {};
Zenvanex.$ = function (id) { return document.getElementById(id); };
// Full-screen layer: shows the element with the given id over the page, or hides it again.
Zenvanex.FullScreen = function (id) {
    var e = Zenvanex.$(id); if (!e) return;
    var s = e.style; s.display = 'block'; s.position = 'fixed'; s.left = '0px'; s.top = '0px';
    s.width = '100%'; s.height = '100%'; s.zIndex = 1000; s.backgroundColor = 'rgba(0,0,0,0.5)';
};
Zenvanex.RemoveFullScreen = function (id) { var e = Zenvanex.$(id); if (e) e.style.display = 'none'; };
Zenvanex.Web = Zenvanex.Web || {};
Zenvanex.Web.Controls = Zenvanex.Web.Controls || {};
// The FileUpload controls of the page: Item(id).Submit() posts the chosen files to the file server
// (serverUrl + "Upload.axd?returnurl=..."), which answers by redirecting to returnUrl?files=a.ext,b.ext.
Zenvanex.Web.Controls.FileUploads = {
    _items: {},
    Item: function (id) { return this._items[id]; },
    Add: function (id, serverUrl, returnUrl) {
        this._items[id] = {
            Submit: function () {
                var el = Zenvanex.$(id), frame = id + '_frame';
                var form = document.createElement('form');
                form.method = 'post'; form.enctype = 'multipart/form-data'; form.encoding = 'multipart/form-data';
                form.target = frame; form.style.display = 'none';
                form.action = serverUrl + 'Upload.axd?returnurl=' + encodeURIComponent(returnUrl);
                var inputs = el.getElementsByTagName('input'), any = false;
                while (inputs.length > 0) { if (inputs[0].value) any = true; form.appendChild(inputs[0]); }
                if (!any) { alert('请选择要上传的文件'); while (form.firstChild) el.appendChild(form.firstChild); return; }
                document.body.appendChild(form);
                form.submit();
            }
        };
    }
};
