// Shared by the pages of the viewer folder: reads init-preview.xml beside the page, loads the
// file one of its attributes names and shows it. Plain script for the help window's browser.

// A path as the program writes it (C:\a\b.xml, \\server\a\b.xml, \a\b.xml, or a name beside
// the page) as an address.
function pvUrl(strPath) {
    var s = strPath.replace(/\\/g, '/');
    if (/^[a-zA-Z]:\//.test(s)) return 'file:///' + s;
    if (s.substr(0, 2) == '//') return 'file:' + s;
    if (s.charAt(0) == '/') return 'file://' + s;
    return location.href.replace(/[?#].*$/, '').replace(/[^\/]*$/, '') + s;
}

function pvLoad(strPath) {
    var strUrl = pvUrl(strPath), doc, req;
    if (typeof ActiveXObject != 'undefined' || 'ActiveXObject' in window) {
        doc = new ActiveXObject('Msxml2.DOMDocument.6.0');
        doc.async = false;
        if (!doc.load(strUrl)) throw new Error(strPath + ': ' + doc.parseError.reason);
        return doc;
    }
    req = new XMLHttpRequest();
    req.open('GET', strUrl, false);
    req.send(null);
    doc = req.responseXML;
    if (!doc || !doc.documentElement || doc.documentElement.nodeName == 'parsererror')
        throw new Error(strPath + ': the file can\'t be read');
    return doc;
}

function pvInit() {
    return pvLoad('init-preview.xml').documentElement;
}

function pvAttr(elm, strName) {
    var s = elm.getAttribute(strName);
    return s == null ? '' : s;
}

function pvText(nd) {
    return nd.text !== undefined ? nd.text : nd.textContent;
}

function pvAdd(elmTo, strTag, strText) {
    var elm = document.createElement(strTag);
    if (strText != null) elm.appendChild(document.createTextNode(strText));
    elmTo.appendChild(elm);
    return elm;
}

// An element as a list item: its name, its attributes and its text, its child elements below.
function pvTree(elmTo, nd) {
    var li = pvAdd(elmTo, 'li', null), ul = null, i, s, ch;
    pvAdd(li, 'b', nd.nodeName);
    for (i = 0; i < nd.attributes.length; i++) {
        pvAdd(li, 'span', ' ' + nd.attributes[i].nodeName + '="').className = 'n';
        pvAdd(li, 'span', nd.attributes[i].nodeValue).className = 'v';
        pvAdd(li, 'span', '"').className = 'n';
    }
    for (i = 0; i < nd.childNodes.length; i++) {
        ch = nd.childNodes[i];
        if (ch.nodeType == 1) {
            if (ul == null) ul = pvAdd(li, 'ul', null);
            pvTree(ul, ch);
        } else if (ch.nodeType == 3 || ch.nodeType == 4) {
            s = ch.nodeValue.replace(/^\s+|\s+$/g, '');
            if (s != '') pvAdd(li, 'span', ' ' + s).className = 't';
        }
    }
}

// Shows the file under a heading; a file that can't be read shows why.
function pvShow(strHeading, strPath, elmRoot) {
    var body = document.getElementById('view'), doc;
    pvAdd(body, 'h2', strHeading);
    pvAdd(body, 'p', strPath).className = 'path';
    try {
        if (strPath == '') throw new Error('init-preview.xml names no file to show');
        doc = pvLoad(strPath);
    } catch (e) {
        pvAdd(body, 'p', e.message).className = 'err';
        return null;
    }
    pvTree(pvAdd(body, 'ul', null), elmRoot ? elmRoot(doc) : doc.documentElement);
    return doc;
}

function pvError(e) {
    pvAdd(document.getElementById('view'), 'p', e.message).className = 'err';
}
