// Stand-in for the website builder's page script library, which the host program ships beside the
// pages it exports and which is not in the repository: the functions and globals that the page
// objects' exported scripts call (the forms of 019 and 020), written from those calls. The kernel
// stand-in copies it beside the page and links it when the page calls one of its functions.
// Fields are checked when their form is sent; a failing field gets a message beside it and the
// form goes to its own action only when every field passes. Nothing is sent by this file itself.

// The browser follows the standard DOM (the form's Send button asks is.ns before sending).
var is = { ns: !!document.getElementById };
// The page's language, for the messages.
var language = document.documentElement.lang || navigator.language || 'en';

var LMFormMessages = {
    en: { required: 'This field is required.', digits: 'Numbers only.', alphanumeric: 'Letters and numbers only, no spaces.', email: 'This is not a valid e-mail address.', checked: 'Please tick this box to send the form.' },
    fr: { required: 'Ce champ est obligatoire.', digits: 'Chiffres uniquement.', alphanumeric: 'Lettres et chiffres uniquement, sans espaces.', email: "Cette adresse e-mail n'est pas valide.", checked: 'Cochez cette case pour envoyer le formulaire.' }
};
var LMFormTexts = LMFormMessages.en;
// The fields registered by LMInputSimpleField, by form name.
var LMFormFields = {};
// The rules of a mobile form's "validation-N" classes: the same numbers as the desktop form
// passes to LMInputSimpleField (1 not empty, 2 and 6 digits, 4 letters and digits, 5 e-mail).
var LMValidationRules = { 1: { required: true }, 2: { digits: true }, 4: { alphanumeric: true }, 5: { email: true }, 6: { digits: true } };

// Calls the page script's handler of an object's event (eventName such as "_OnSubmit"): the
// handler is named after the element's id or, for an element inside an object, the object's.
function FireEvent(id, eventName) {
    for (var e = document.getElementById(id); e; e = e.parentElement) {
        var handler = e.id ? window[e.id + eventName] : null;
        if (typeof handler === 'function') return handler.call(e);
    }
}

// Registers a field of a form with the rules it is checked against when the form is sent.
function LMInputSimpleField(id, formName, p3, p4, p5, p6, p7, p8, digits, alphanumeric, email, required) {
    var field = document.getElementById(id);
    if (!field) return null;
    field.LMRules = { digits: digits, alphanumeric: alphanumeric, email: email, required: required };
    (LMFormFields[formName] = LMFormFields[formName] || []).push(field);
    return field;
}

// The form's FSubmit and FReset: FSubmit sends the form through its submit event, which checks the
// registered fields first; a form whose technology is "js" runs its code instead of being sent.
function FormBindSubmitReset(formName) {
    var form = document.getElementById(formName) || document.forms[formName];
    if (!form) return;
    form.noValidate = true;
    // Before the form's own onsubmit (the page script's event): a failing field stops the sending.
    form.addEventListener('submit', function (e) {
        if (!LMCheckFields(LMFormFields[formName] || [])) { e.preventDefault(); e.stopImmediatePropagation(); }
    }, true);
    form.addEventListener('submit', function (e) { LMRunFormCode(form, e); });
    form.addEventListener('reset', function () { LMClearErrors(LMFormFields[formName] || []); });
    form.FSubmit = function () { form.requestSubmit(); };
    form.FReset = function () { form.reset(); };
    // The page script's actions name the object, whose element holds the form.
    var holder = form.parentElement && form.parentElement.closest('[id]');
    if (holder && !holder.FSubmit) { holder.FSubmit = form.FSubmit; holder.FReset = form.FReset; }
}

// The messages in the page's language (English when there are none in it).
function InitFormValidationResources(lang) {
    LMFormTexts = LMFormMessages[String(lang || '').substring(0, 2).toLowerCase()] || LMFormMessages.en;
}

// A field's message goes when the field is changed.
function InitFormValidation() {
    for (var name in LMFormFields) LMFormFields[name].forEach(LMBindClear);
}

// The mobile form: its fields are checked by their "validation-N" classes and the required
// boxes when it is sent (also through FSubmit, which triggers the jQuery submit event).
function validatejQueryMobileForm(selector) {
    var form = document.querySelector(selector);
    if (!form) return;
    var fields = [];
    Array.prototype.forEach.call(form.querySelectorAll('input, textarea, select'), function (field) {
        var m = /\bvalidation-(\d+)\b/.exec(field.className);
        var rules = m && LMValidationRules[m[1]];
        if (field.required) rules = { required: true };
        if (!rules) return;
        field.LMRules = rules;
        fields.push(field);
        LMBindClear(field);
    });
    form.noValidate = true;
    $(form).on('submit', function (e) {
        if (!LMCheckFields(fields)) return false;
        FireEvent(form.id, '_OnSubmit');
        return LMRunFormCode(form, e);
    }).on('reset', function () {
        LMClearErrors(fields);
        FireEvent(form.id, '_OnReset');
    });
}

// The privacy-policy link opens the policy page: the link's own script (data-branch) or its address.
function LMPrivacyPolicyLink(id) {
    var link = document.getElementById(id);
    if (!link) return;
    link.onclick = function () {
        var code = link.getAttribute('data-branch');
        if (code) new Function(code).call(link);
        else window.open(link.href, link.target || '_self');
        return false;
    };
}

// A form sent with the technology "js" runs its code (the jscode attribute) and goes nowhere.
function LMRunFormCode(form, e) {
    if (form.getAttribute('technology') !== 'js') return true;
    e.preventDefault();
    new Function(form.getAttribute('jscode') || '').call(form);
    return false;
}

// Checks each field against its rules, shows a message beside each failing one; true when all pass.
function LMCheckFields(fields) {
    LMClearErrors(fields);
    var ok = true;
    fields.forEach(function (field) {
        var text = LMFieldError(field, field.LMRules);
        if (text) { LMShowError(field, text); ok = false; }
    });
    return ok;
}

function LMFieldError(field, rules) {
    if (field.type === 'checkbox' || field.type === 'radio') return rules.required && !field.checked ? LMFormTexts.checked : '';
    var value = field.type === 'file' ? (field.files.length ? 'file' : '') : String(field.value).trim();
    if (value === '') return rules.required ? LMFormTexts.required : '';
    if (rules.digits && !/^[0-9 ]+$/.test(value)) return LMFormTexts.digits;
    if (rules.alphanumeric && !/^[\p{L}\p{N}]+$/u.test(value)) return LMFormTexts.alphanumeric;
    if (rules.email && !/^[^\s@]+@[^\s@]+\.[^\s@]+$/.test(value)) return LMFormTexts.email;
    return '';
}

// The message goes after the field (after the box jQuery Mobile wraps it in). Where the page's
// style places ".formError" absolutely, it sits over the field's top left corner.
function LMShowError(field, text) {
    var box = /\bui-(input-text|checkbox|select)\b/.test(field.parentNode.className) ? field.parentNode : field;
    var error = document.createElement('div');
    error.className = 'formError';
    error.style.color = '#c00';
    error.innerHTML = "<div class='formErrorContent'></div>";
    error.firstChild.textContent = text;
    error.onclick = function () { LMClearErrors([field]); };
    box.parentNode.insertBefore(error, box.nextSibling);
    field.LMError = error;
    if (getComputedStyle(error).position === 'absolute' && error.offsetParent) {
        var at = field.getBoundingClientRect(), parent = error.offsetParent.getBoundingClientRect();
        error.style.left = (at.left - parent.left) + 'px';
        error.style.top = Math.max(0, at.top - parent.top - error.offsetHeight) + 'px';
    }
}

function LMClearErrors(fields) {
    fields.forEach(function (field) {
        if (field.LMError && field.LMError.parentNode) field.LMError.parentNode.removeChild(field.LMError);
        field.LMError = null;
    });
}

function LMBindClear(field) {
    if (field.LMClear) return;
    field.LMClear = function () { LMClearErrors([field]); };
    field.addEventListener('input', field.LMClear);
    field.addEventListener('change', field.LMClear);
}
