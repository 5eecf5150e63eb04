// The "Grid Layout Actions..." box: its prompt is no action, so choosing it posts nothing.
function GridActionsIndexChanging(sender, eventArgs) {
    if (eventArgs.get_item().get_value() == '') {
        eventArgs.set_cancel(true);
    }
}
