// Stand-in download server: a shop-extras script that update 2 removes.
