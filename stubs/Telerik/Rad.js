/* Stand-in for Telerik UI for ASP.NET AJAX: the client script of the stand-in controls, rendered inline by
   RadScriptManager. $find(id) takes a client id or a server ID and gives windows show()/close(), grids
   rowCount()/selectedKey()/isDirty()/setEditable()/setFilter(), toolbars postBack(value).
   Rad.onSubmit(fn) runs fn before every submit (button or __doPostBack). */
var Rad = {
  z: 1000, hooks: [],
  el: function (id) {
    if (!id || id.nodeType) return id;
    return document.getElementById(id) || document.querySelector('[data-sid="' + id + '"]') || document.querySelector('[id$="_' + id + '"]');
  },
  val: function (id) { var e = Rad.el(id); return e ? e.value : ''; },
  call: function (fn, el, args) { var f = window[fn]; if (f) f($find(el), args || {}); },
  onSubmit: function (fn) { Rad.hooks.push(fn); },
  runHooks: function () { for (var i = 0; i < Rad.hooks.length; i++) Rad.hooks[i](); },
  changed: function (i) {
    var a = i.value, b = i.defaultValue;
    if (i.type == 'number') { a = a === '' ? '' : Number(a); b = b === '' ? '' : Number(b); }
    return a !== b;
  },
  tbClick: function (b) {
    var tb = b.closest('[data-rad=toolbar]'), cancel = false, v = b.getAttribute('data-value');
    var item = { get_value: function () { return v; } };
    var args = { get_item: function () { return item; }, set_cancel: function (c) { cancel = c; } };
    var fn = tb.getAttribute('data-clicking');
    if (fn) Rad.call(fn, tb, args);
    if (!cancel) __doPostBack(tb.getAttribute('data-uid'), v);
  }
};
function $find(id) {
  var e = Rad.el(id); if (!e) return null;
  var o = {}, t = e.getAttribute('data-rad');
  if (t == 'window') {
    o.show = function () { e.style.display = 'block'; e.style.zIndex = ++Rad.z; };
    o.close = function () { e.style.display = 'none'; };
  } else if (t == 'grid') {
    var q = function (s) { return e.querySelectorAll(s); };
    o.rowCount = function () { return q('tr[data-key]').length; };
    o.selectedKey = function () { var r = e.querySelector('tr.rgSelectedRow'); return r ? r.getAttribute('data-key') : null; };
    o.isDirty = function () { var l = q('input.rgBatch'); for (var i = 0; i < l.length; i++) if (!l[i].disabled && Rad.changed(l[i])) return true; return false; };
    o.setEditable = function (b) { var l = q('input.rgBatch'); for (var i = 0; i < l.length; i++) l[i].disabled = !b; };
    o.setFilter = function (col, value, fn) {
      var v = e.querySelector('[data-fcol="' + col + '"]'), f = e.querySelector('[data-ffun="' + col + '"]');
      if (v) { v.value = value; f.value = value === '' ? 'NoFilter' : fn; }
    };
  } else if (t == 'toolbar') {
    o.postBack = function (v) { __doPostBack(e.getAttribute('data-uid'), v); };
  }
  return o;
}
document.addEventListener('click', function (ev) {
  var t = ev.target, x;
  if ((x = t.closest('.rwClose'))) { ev.preventDefault(); x.closest('[data-rad=window]').style.display = 'none'; }
  else if ((x = t.closest('[data-rad=toolbar] button'))) Rad.tbClick(x);
  else if ((x = t.closest('.rpiHead'))) { var c = x.nextElementSibling.style; c.display = c.display == 'none' ? '' : 'none'; }
  else if ((x = t.closest('tr[data-key]'))) {
    var s = x.parentNode.querySelectorAll('tr.rgSelectedRow');
    for (var i = 0; i < s.length; i++) s[i].classList.remove('rgSelectedRow');
    x.classList.add('rgSelectedRow');
  }
});
document.addEventListener('DOMContentLoaded', function () {
  var f = document.forms[0]; if (!f) return;
  var s = f.submit;
  f.submit = function () { Rad.runHooks(); s.call(f); };
  f.addEventListener('submit', Rad.runHooks);
});
