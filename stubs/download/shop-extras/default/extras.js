// Stand-in download server: the shop-extras area's script, version 1.
var shopExtrasVersion = 1;
