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

// Whether an input, a list or a group of checkboxes or radio buttons holds a value
function ew_HasValue(elm) {
	if (elm.length !== undefined && !elm.options && !elm.type) { // a group of inputs of one name
		for (var i = 0; i < elm.length; i++)
			if (elm[i].checked) return true;
		return false;
	}
	if (elm.type == "checkbox" || elm.type == "radio")
		return elm.checked;
	return elm.value.replace(/^\s+|\s+$/g, "") != "";
}

// Shows a check's message and puts the cursor on the input; the form is not sent
function ew_OnError(page, elm, msg) {
	alert(msg);
	var input = (elm.length !== undefined && !elm.options && !elm.type) ? elm[0] : elm;
	if (input && input.focus) input.focus();
	return false;
}
