// Shows a message of the page to the user under its title.
function ShowError(title, message) {
    alert(title + '\n\n' + message);
}

// Lets the list scroll within its div.
function scrolltbl() {
    $('#DivPatLst').css({ 'max-height': '70vh', 'overflow-y': 'auto' });
}
