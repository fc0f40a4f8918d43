function ShowMenu(intIndex)
{
	// Lists every hyperlink of the shape in a small menu; choosing one opens it.
	var objShape = parent.g_XMLDoc.getElementsByTagName("Shape")[intIndex];
	var colLinks = objShape.getElementsByTagName("Hyperlink");
	var objMenu = document.getElementById("hlMenu");
	if (objMenu == null) {
		objMenu = document.createElement("div");
		objMenu.id = "hlMenu";
		objMenu.style.position = "absolute";
		objMenu.style.background = "white";
		objMenu.style.border = "1px solid black";
		document.body.appendChild(objMenu);
	}
	objMenu.innerHTML = "";
	for (var i = 0; i < colLinks.length; i++) {
		var objLink = CreateHLObj(colLinks[i]);
		var objItem = document.createElement("a");
		objItem.href = objLink.href;
		objItem.target = objLink.newWindow ? "_blank" : "_parent";
		objItem.appendChild(document.createTextNode(objLink.description));
		objMenu.appendChild(objItem);
		objMenu.appendChild(document.createElement("br"));
	}
	objMenu.style.display = "block";
}
