Placeholder for the PV2 fx_CZZZ_beacon.fx in the stand-in add-on archive.
