// The browser side of the site's pages: the page object, the form checks and their messages.

// The phrases the scripts show, handed over by the master page
function ew_Language(phrases) {
	this.Phrase = function(id) {
		return phrases[id] || id;
	};
}

// A page object; each page adds its ValidateForm
function ew_Page(name) {
	this.Name = name;
	this.PageID = "";
	this.FormName = "";
	this.ValidateRequired = true;
	this.ValidateForm = function(fobj) {
		return true;
	};
	this.Form_CustomValidate = function(fobj) {
		return true;
	};
}

// A form object; each page adds its Validate
function ew_Form(name) {
	this.Name = name;
	this.ValidateRequired = true;
	this.Form = null;
	this.Form_CustomValidate = function(fobj) {
		return true;
	};
}

// Text areas stay plain text areas; the sizes are in columns and rows times these
var _width_multiplier = 1, _height_multiplier = 1;
function ew_TextArea(id, width, height) {
}
function ew_ReadOnlyTextArea(id, width, height) {
	var elm = document.getElementById(id);
	if (elm) elm.readOnly = true;
}

// An empty value, or a whole number
function ew_CheckInteger(value) {
	return value.replace(/^\s+|\s+$/g, "") == "" || /^\s*[+-]?\d+\s*$/.test(value);
}

// Whether an input, a list or a group of checkboxes or radio buttons holds a value; a file
// input whose stored file is kept ("a_" choice 1) holds one
function ew_HasValue(elm) {
	if (elm.length !== undefined && !elm.options && !elm.type) { // a group of inputs of one name
		for (var i = 0; i < elm.length; i++)
			if (elm[i].checked) return true;
		return false;
	}
	if (elm.type == "checkbox" || elm.type == "radio")
		return elm.checked;
	if (elm.type == "file" && elm.value == "") {
		var choice = elm.form.elements[elm.name.replace(/^x/, "a")];
		return !!(choice && choice.length && choice[0].checked && choice[0].value == "1");
	}
	return elm.value.replace(/^\s+|\s+$/g, "") != "";
}

// Shows a check's message and puts the cursor on the input; the form is not sent
function ew_OnError(page, elm, msg) {
	alert(msg);
	var input = (elm.length !== undefined && !elm.options && !elm.type) ? elm[0] : elm;
	if (input && input.focus) input.focus();
	return false;
}

// Sorts a list: goes to the address that sorts it by the column clicked
function ew_Sort(e, url, type) {
	window.location = url;
}

// Highlights a list row under the pointer; a click selects it
function ew_MouseOver(e, row) {
	row.className += " ewTableHighlightRow";
}
function ew_MouseOut(e, row) {
	row.className = row.className.replace(/ ?ewTableHighlightRow/g, "");
}
function ew_Click(e, row) {
	if (/ewTableSelectRow/.test(row.className))
		row.className = row.className.replace(/ ?ewTableSelectRow/g, "");
	else
		row.className += " ewTableSelectRow";
}

// Fills the list id with the options that follow the value chosen in the list parentId: the
// server runs the list's own SQL (s_id) with that value. The value chosen before stays chosen
// when it is still an option; a changed list updates the lists that follow it.
function ew_UpdateOpt(id, parentId, changed) {
	var form = document.getElementById(id).form;
	var elm = form.elements[id], parent = form.elements[parentId];
	var selected = elm.value, values = [];
	for (var i = 0; i < parent.options.length; i++)
		if (parent.options[i].selected && parent.options[i].value != "") values.push(parent.options[i].value);
	var request = new XMLHttpRequest();
	request.open("POST", "ewlookup.aspx");
	request.setRequestHeader("Content-Type", "application/x-www-form-urlencoded");
	request.onload = function() {
		var rows = JSON.parse(request.responseText);
		elm.options.length = 1; // "Please select"
		for (var i = 0; i < rows.length; i++)
			elm.options[elm.options.length] = new Option(rows[i][1], rows[i][0], false, rows[i][0] == selected);
		if (changed && elm.onchange) elm.onchange();
	};
	request.send("s=" + encodeURIComponent(form.elements["s_" + id].value) + "&f=" + encodeURIComponent(values.join(",")) +
		"&lft=" + encodeURIComponent(form.elements["lft_" + id].value));
}

// Fills each [list, list it follows, changed] at the start
function ew_UpdateOpts(lists) {
	for (var i = 0; i < lists.length; i++)
		ew_UpdateOpt(lists[i][0], lists[i][1], lists[i][2]);
}
