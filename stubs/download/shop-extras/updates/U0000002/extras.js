// Stand-in download server: the shop-extras area's script, version 2.
var shopExtrasVersion = 2;
