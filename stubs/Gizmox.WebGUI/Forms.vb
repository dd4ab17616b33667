' Stand-in for Visual WebGUI (Gizmox.WebGUI): the host framework of the module, over System.Windows.Forms.
