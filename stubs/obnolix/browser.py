#!/usr/bin/env python3
"""Stand-in for the browser that the Browser setting names: appends the URL it is given to the file
that BROWSER_LOG names (default: opened-urls.txt beside this script)."""
import os, sys

with open(os.environ.get("BROWSER_LOG") or os.path.join(os.path.dirname(os.path.abspath(__file__)), "opened-urls.txt"), "a") as log:
    log.write(" ".join(sys.argv[1:]) + "\n")
