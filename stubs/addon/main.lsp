;; Sample add-on, a stand-in: stubs/start packs this folder as the pack named by setup.ini's data.
;; install.scr loads this file and then calls addon_setup with the install folder.
(defun addon_setup (folder)
  (princ (strcat "\nAdd-on installed in " folder))
  (princ)
)
