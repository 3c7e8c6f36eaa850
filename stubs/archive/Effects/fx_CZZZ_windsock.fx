Placeholder for fx_CZZZ_windsock.fx in the stand-in add-on archive.
