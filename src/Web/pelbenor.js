// Page script: the program calls these through the browser's InvokeScript, and the page's links call them too.
var pbHeights = {};

function pbFlag(v) {
	return v === true || v === 1 || String(v).toLowerCase() === 'true';
}

function pbWrap(id) {
	return document.getElementById('pbw_' + id) || document.getElementById(id);
}

function addDefinition(html, id, ordinal, moreText, lessText) {
	var main = document.getElementById('maindiv');
	if (!main) return;
	var old = document.getElementById('pbw_' + id);
	if (old) old.parentNode.removeChild(old);
	var wrap = document.createElement('div');
	wrap.id = 'pbw_' + id;
	wrap.className = 'pbwrap';
	wrap.setAttribute('ordinal', String(ordinal));
	wrap.innerHTML = "<div class='pbbody' id='pbb_" + id + "'>" + html + "</div>" +
		"<div class='pbtoggle' id='pbt_" + id + "' style='display:none'>" +
		"<a href='#' id='pbm_" + id + "' onclick='toggleDefinition(\"" + id + "\");return false;'>" + moreText + "</a>" +
		"<a href='#' id='pbl_" + id + "' style='display:none' onclick='toggleDefinition(\"" + id + "\");return false;'>" + lessText + "</a></div>";
	var n = parseInt(ordinal, 10), next = null, c;
	for (c = main.firstChild; c; c = c.nextSibling) {
		if (c.nodeType == 1 && parseInt(c.getAttribute('ordinal'), 10) > n) { next = c; break; }
	}
	if (next) main.insertBefore(wrap, next); else main.appendChild(wrap);
	resizeObjects();
}

function saveRealHeight(id, height) {
	var body = document.getElementById('pbb_' + id), toggle = document.getElementById('pbt_' + id);
	if (!body) return;
	var h = parseInt(height, 10);
	body.style.height = '';
	pbHeights[id] = { real: body.scrollHeight, collapsed: h };
	if (h < 0 || body.scrollHeight <= h) {
		if (toggle) toggle.style.display = 'none';
	} else {
		body.style.height = h + 'px';
		body.style.overflow = 'hidden';
		if (toggle) toggle.style.display = '';
	}
}

function toggleDefinition(id) {
	var body = document.getElementById('pbb_' + id), more = document.getElementById('pbm_' + id), less = document.getElementById('pbl_' + id);
	var info = pbHeights[id];
	if (!body || !info) return;
	var open = body.style.height === '';
	body.style.height = open ? info.collapsed + 'px' : '';
	more.style.display = open ? '' : 'none';
	less.style.display = open ? 'none' : '';
	resizeObjects();
}

function showDiv(id, show) {
	var e = pbWrap(id);
	if (e) e.style.display = pbFlag(show) ? '' : 'none';
}

function hideDiv(id) {
	showDiv(id, false);
}

function showMoreButton(show) {
	var e = document.getElementById('ShowMore');
	if (e) e.style.visibility = pbFlag(show) ? 'visible' : 'hidden';
}

function showMore() {
	showMoreButton(false);
	window.location.href = 'pelbenorcmd://showmore/';
}

function resizeObjects() {
	var main = document.getElementById('maindiv');
	if (!main) return;
	var w = (document.body.clientWidth || main.offsetWidth) - 24, tags = ['object', 'embed', 'iframe'], i, j, list;
	if (w < 50) return;
	for (i = 0; i < tags.length; i++) {
		list = main.getElementsByTagName(tags[i]);
		for (j = 0; j < list.length; j++) {
			list[j].width = w;
			list[j].height = Math.round(w * 3 / 4);
		}
	}
}

function copyImageToClipboard(imgId) {
	var img = document.getElementById(imgId);
	if (!img) return;
	if (document.body.createControlRange) {
		var r = document.body.createControlRange();
		r.add(img);
		r.execCommand('Copy');
	} else if (window.getSelection) {
		var range = document.createRange(), sel = window.getSelection();
		range.selectNode(img);
		sel.removeAllRanges();
		sel.addRange(range);
		document.execCommand('copy');
		sel.removeAllRanges();
	}
}

window.onresize = resizeObjects;
