Placeholder for fx_CZZZ_beacon.fx in the stand-in add-on archive.
