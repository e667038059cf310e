// Client side of the web dialogs. Each dialog control adds its client id and its postback call
// to the WebDialogs array; WebDialog_Open shows a dialog page in a modal box inside this page,
// and the dialog page hands its answer to WebDialog_Close, which posts it back.
var WebDialog_Calls = null;
var WebDialog_Box = null;
var WebDialog_ClientId = null;

// Prepares the WebDialogs pairs (client id, postback call) for look-up by client id.
function WebDialog_Init()
{
	WebDialog_Calls = {};
	var pairs = (typeof WebDialogs == 'undefined') ? [] : WebDialogs;
	for (var i = 0; i + 1 < pairs.length; i += 2)
		WebDialog_Calls[pairs[i]] = pairs[i + 1];
}

// Shows the page at url in a centred frame sized from the dialogWidth and dialogHeight features.
function WebDialog_Open(url, clientId, features)
{
	var settings = {};
	var parts = features.split(';');
	for (var i = 0; i < parts.length; i++)
	{
		var colon = parts[i].indexOf(':');
		settings[parts[i].substring(0, colon)] = parts[i].substring(colon + 1);
	}
	WebDialog_ClientId = clientId;
	WebDialog_Box = document.createElement('div');
	WebDialog_Box.style.cssText = 'position:fixed;left:0;top:0;width:100%;height:100%;z-index:10000;background:rgba(0,0,0,0.3)';
	var frame = document.createElement('iframe');
	frame.src = url;
	frame.style.cssText = 'position:absolute;left:50%;top:50%;transform:translate(-50%,-50%);border:1px solid #666;background:#fff';
	frame.style.width = settings.dialogWidth;
	frame.style.height = settings.dialogHeight;
	WebDialog_Box.appendChild(frame);
	document.body.appendChild(WebDialog_Box);
}

// Called by the dialog page with its answer: removes the box and runs the dialog's postback call
// with the answer, escaped for the JavaScript string it stands in, in place of @WebDialogResponse@.
function WebDialog_Close(answer)
{
	document.body.removeChild(WebDialog_Box);
	if (WebDialog_Calls == null || !(WebDialog_ClientId in WebDialog_Calls))
		WebDialog_Init();
	var escaped = answer.replace(/\\/g, '\\\\').replace(/'/g, "\\'").replace(/"/g, '\\"');
	eval(WebDialog_Calls[WebDialog_ClientId].replace('@WebDialogResponse@', function () { return escaped; }));
}
