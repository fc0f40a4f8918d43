// Frameset script of a map page exported to HTML: loads the page's shape data (data.xml) so
// that the main page can find each shape's hyperlinks.
var g_XMLDoc = null;

function XMLData(strURL)
{
	var objRequest = new XMLHttpRequest();
	objRequest.open("GET", strURL, false);
	objRequest.send(null);
	g_XMLDoc = objRequest.responseXML;
}

XMLData("data.xml");
