// Shared by the dialog pages: shows what the query string that the dialog control wrote asks for,
// and answers the opening page through its WebDialog_Close as "code~button", followed by "~" and
// the page's value where it has one.
var WebDialogPage_Captions = {
	OK: ['OK'], OKCancel: ['OK', 'Cancel'], RetryCancel: ['Retry', 'Cancel'],
	YesNo: ['Yes', 'No'], YesNoCancel: ['Yes', 'No', 'Cancel']
};

function WebDialogPage_Query(name)
{
	var match = new RegExp('[?&]' + name + '=([^&]*)').exec(location.search);
	return match ? decodeURIComponent(match[1].replace(/\+/g, ' ')) : '';
}

function WebDialogPage_Load()
{
	var byId = function (id) { return document.getElementById(id); };
	var code = WebDialogPage_Query('code');
	byId('message').textContent = WebDialogPage_Query('message');
	byId('icon').src = 'WebDialog' + WebDialogPage_Query('icon') + '.png';
	byId('icon').alt = WebDialogPage_Query('icon');
	if (WebDialogPage_Query('codevisibility') == 'visible')
		byId('code').textContent = code;

	var input = byId('input'), list = byId('dropdown') || byId('listbox');
	if (input)
		input.value = WebDialogPage_Query('defaultinput');
	if (list)
	{
		var items = WebDialogPage_Query('items');
		items = items ? items.split(';') : [];
		for (var i = 0; i < items.length; i++)
			list.options.add(new Option(items[i], items[i]));
		list.multiple = WebDialogPage_Query('selecttype') == 'Multiple';
	}

	// The input and drop-down pages always answer with a third part; the list box page only
	// when something is selected, its values joined by a backtick.
	var value = function ()
	{
		if (input)
			return input.value;
		if (byId('dropdown'))
			return list.value;
		if (!list)
			return null;
		var chosen = [];
		for (var i = 0; i < list.options.length; i++)
			if (list.options[i].selected)
				chosen.push(list.options[i].value);
		return chosen.length ? chosen.join('`') : null;
	};
	var captions = WebDialogPage_Captions[WebDialogPage_Query('buttons')] || ['OK'];
	captions.forEach(function (caption)
	{
		var button = document.createElement('button');
		button.type = 'button';
		button.textContent = caption;
		button.onclick = function ()
		{
			var third = value();
			parent.WebDialog_Close(code + '~' + caption + (third == null ? '' : '~' + third));
		};
		byId('buttons').appendChild(button);
	});
}
